' Holds the order-entry screen's commands as bindable properties, each backed by its own field,
' and announces a replacement through OnPropertyChanged so that a bound control can pick up the
' new command. Nothing in this part of the class creates or runs a command: whoever assigns a
' property supplies the object, and the getter hands that object back until it is replaced. Every
' setter compares the incoming command with the stored one through the getter, writes the field
' only when they differ, and then raises one notification carrying that property's name. The
' properties share no state with each other, so the order in which they are assigned does not
' matter to this code. All are typed ICommand except one, which is typed as the toolkit's
' RelayCommand.
Imports System.Windows.Input
Imports LormeTia

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits Base.BaseViewModel

#Region "Commands"

    ''' <summary>
    ''' Every command property in this region follows the same three steps: compare, store, then
    ''' notify. A new command property should keep all three steps in this order, so it raises a
    ''' notification exactly when a different command is stored.
    ''' </summary>
    Public Property UpdateCustomerNameCommand As ICommand
        Set(value As ICommand)
            ' Equals here is the shared Object.Equals(Object, Object). Two Nothing values or the
            ' same instance count as equal; otherwise the stored command's own Equals decides.
            ' Storing the command that is already there, or Nothing over Nothing, returns early
            ' and raises no notification, so the screen does not rebind when nothing changed.
            If Equals(UpdateCustomerNameCommand, value) Then
                ' Worked sequence for this setter: storing A, then A again, then B, then Nothing
                ' twice raises three notifications, one each for A, B and Nothing. The second A
                ' and the second Nothing stop at this Return and leave the field untouched.
                Return
            End If

            ' The field is written before the notification so that anything reacting to it reads
            ' the new command through the getter. Swapping these two lines would hand listeners
            ' the old command.
            _UpdateCustomerNameCommand = value
            ' NameOf produces the text "UpdateCustomerNameCommand", which keeps the notification
            ' in step with a rename of the property. Bindings that name the property as plain text
            ' still have to be renamed by hand.
            OnPropertyChanged(NameOf(UpdateCustomerNameCommand))
        End Set
        Get
            ' The getter returns the field as it is and creates nothing on demand, so it yields
            ' Nothing until a command has been stored.
            Return _UpdateCustomerNameCommand
        End Get
    End Property

    ''' <summary>
    ''' Like every property in this region, this one relies on a field with the same name plus a
    ''' leading underscore. The setter writes that field and the getter reads it, so renaming the
    ''' property means renaming the field as well.
    ''' </summary>
    Public Property RewardsCardNumberPadCancelCommand As ICommand
        Set(value As ICommand)
            ' The comparison reads the current value through the property's own getter rather than
            ' through the field. Both give the same object here because the getter returns the
            ' field unchanged, so the test always compares against what bindings would read.
            If Equals(RewardsCardNumberPadCancelCommand, value) Then
                Return
            End If

            ' Code in the class that writes this field directly, instead of going through the
            ' property, stores the command without any notification. A bound control would then
            ' keep the command it read earlier.
            _RewardsCardNumberPadCancelCommand = value
            ' The notification names only this property, so controls bound to the other commands
            ' in this region are not asked to read their values again.
            OnPropertyChanged(NameOf(RewardsCardNumberPadCancelCommand))
        End Set
        Get
            Return _RewardsCardNumberPadCancelCommand
        End Get
    End Property

    ''' <summary>
    ''' The same command instance may be stored both here and in RewardsCardNumberPadCancelCommand.
    ''' Each property keeps its own reference and raises its own notification, so assigning one
    ''' never sets or clears the other.
    ''' </summary>
    Public Property RewardsQRCodeScanCancelCommand As ICommand
        Set(value As ICommand)
            If Equals(RewardsQRCodeScanCancelCommand, value) Then
                Return
            End If

            ' This setter calls nothing on the command being replaced. It simply overwrites the
            ' field, and any other holder of the old command keeps its reference.
            _RewardsQRCodeScanCancelCommand = value
            OnPropertyChanged(NameOf(RewardsQRCodeScanCancelCommand))
        End Set
        Get
            Return _RewardsQRCodeScanCancelCommand
        End Get
    End Property

    ''' <summary>
    ''' Readers of this property see only the ICommand members: Execute, CanExecute and the
    ''' CanExecuteChanged event. Anything specific to the concrete command type needs a cast by the
    ''' reader.
    ''' </summary>
    Public Property ScaleButtonCommand As ICommand
        Set(value As ICommand)
            ' Object.Equals accepts Nothing on either side without throwing, so assigning Nothing
            ' here is allowed. It clears the stored command and raises one notification, but only
            ' if a command was stored before.
            If Equals(ScaleButtonCommand, value) Then
                Return
            End If

            _ScaleButtonCommand = value
            OnPropertyChanged(NameOf(ScaleButtonCommand))
        End Set
        Get
            Return _ScaleButtonCommand
        End Get
    End Property

    ''' <summary>
    ''' Replacing the command re-announces this property only. A change in whether the stored
    ''' command can execute travels through that command's own CanExecuteChanged event, not through
    ''' this notification.
    ''' </summary>
    Public Property TimeBasedClockUpdateTimeCommand As ICommand
        Set(value As ICommand)
            ' Two distinct instances built around the same handler still count as different unless
            ' their type overrides Equals. Rebuilding the command and assigning it therefore
            ' raises a notification every time.
            If Equals(TimeBasedClockUpdateTimeCommand, value) Then
                Return
            End If

            ' The reverse case also holds. If the stored command's type overrides Equals and
            ' reports a new instance as equal, the new instance is discarded at the Return above
            ' and the old one stays in the field.
            _TimeBasedClockUpdateTimeCommand = value
            OnPropertyChanged(NameOf(TimeBasedClockUpdateTimeCommand))
        End Set
        Get
            Return _TimeBasedClockUpdateTimeCommand
        End Get
    End Property

    ''' <summary>
    ''' Each property lists Set before Get. Visual Basic does not depend on accessor order, so
    ''' either order compiles and behaves the same.
    ''' </summary>
    Public Property RefundReasonCommand As ICommand
        Set(value As ICommand)
            If Equals(RefundReasonCommand, value) Then
                Return
            End If

            _RefundReasonCommand = value
            OnPropertyChanged(NameOf(RefundReasonCommand))
        End Set
        Get
            Return _RefundReasonCommand
        End Get
    End Property

    ''' <summary>
    ''' The setter is public, so any code holding the view model can replace this command at any
    ''' time. The last assignment wins, and each assignment that differs from the stored command
    ''' raises one notification.
    ''' </summary>
    Public Property SearchResultSelectedCommand As ICommand
        Set(value As ICommand)
            If Equals(SearchResultSelectedCommand, value) Then
                Return
            End If

            _SearchResultSelectedCommand = value
            OnPropertyChanged(NameOf(SearchResultSelectedCommand))
        End Set
        Get
            Return _SearchResultSelectedCommand
        End Get
    End Property


    ''' <summary>
    ''' DiscountRemoveCommand and DiscountAddCommand are separate properties with separate fields.
    ''' Storing a command in one leaves the other as it was, even when that other holds Nothing.
    ''' </summary>
    Public Property DiscountRemoveCommand As ICommand
        Set(value As ICommand)
            If Equals(DiscountRemoveCommand, value) Then
                Return
            End If

            _DiscountRemoveCommand = value
            OnPropertyChanged(NameOf(DiscountRemoveCommand))
        End Set
        Get
            Return _DiscountRemoveCommand
        End Get
    End Property

    ''' <summary>
    ''' This property and the four other properties named ...NumberPadButtonCommand are independent.
    ''' Assigning one shared command to all five stores five references and raises five
    ''' notifications, one for each name.
    ''' </summary>
    Public Property LoyaltyCardNumberPadButtonCommand As ICommand
        Set(value As ICommand)
            If Equals(LoyaltyCardNumberPadButtonCommand, value) Then
                Return
            End If

            ' If OnPropertyChanged throws, the field already holds the new command, because the
            ' write comes before the notification.
            _LoyaltyCardNumberPadButtonCommand = value
            OnPropertyChanged(NameOf(LoyaltyCardNumberPadButtonCommand))
        End Set
        Get
            Return _LoyaltyCardNumberPadButtonCommand
        End Get
    End Property

    Public Property RewardsNumberPadButtonCommand As ICommand
        Set(value As ICommand)
            If Equals(RewardsNumberPadButtonCommand, value) Then
                Return
            End If

            _RewardsNumberPadButtonCommand = value
            OnPropertyChanged(NameOf(RewardsNumberPadButtonCommand))
        End Set
        Get
            Return _RewardsNumberPadButtonCommand
        End Get
    End Property

    ''' <summary>
    ''' The getter has no side effects and allocates nothing. Reading it repeatedly, as the setter's
    ''' comparison does, returns the same stored reference until an assignment stores a different
    ''' command.
    ''' </summary>
    Public Property PriceChangeNumberPadButtonCommand As ICommand
        Set(value As ICommand)
            If Equals(PriceChangeNumberPadButtonCommand, value) Then
                Return
            End If

            _PriceChangeNumberPadButtonCommand = value
            OnPropertyChanged(NameOf(PriceChangeNumberPadButtonCommand))
        End Set
        Get
            Return _PriceChangeNumberPadButtonCommand
        End Get
    End Property

    Public Property DiscountNumberPadButtonCommand As ICommand
        Set(value As ICommand)
            If Equals(DiscountNumberPadButtonCommand, value) Then
                Return
            End If

            _DiscountNumberPadButtonCommand = value
            OnPropertyChanged(NameOf(DiscountNumberPadButtonCommand))
        End Set
        Get
            Return _DiscountNumberPadButtonCommand
        End Get
    End Property

    Public Property DiscountAddCommand As ICommand
        Set(value As ICommand)
            If Equals(DiscountAddCommand, value) Then
                Return
            End If

            _DiscountAddCommand = value
            OnPropertyChanged(NameOf(DiscountAddCommand))
        End Set
        Get
            Return _DiscountAddCommand
        End Get
    End Property

    ''' <summary>
    ''' The equality check only decides whether to store and notify. It does not inspect what the
    ''' command does, so any command that Equals reports as different is accepted.
    ''' </summary>
    Public Property LineItemDiscountCommand As ICommand
        Set(value As ICommand)
            If Equals(LineItemDiscountCommand, value) Then
                Return
            End If

            _LineItemDiscountCommand = value
            OnPropertyChanged(NameOf(LineItemDiscountCommand))
        End Set
        Get
            Return _LineItemDiscountCommand
        End Get
    End Property

    ''' <summary>
    ''' Because each setter compares before it stores, a setup routine that assigns the same
    ''' instances twice raises notifications only on its first pass. On the second pass every setter
    ''' ends at its Return.
    ''' </summary>
    Public Property TabletReceiptPrinterChangeCommand As ICommand
        Set(value As ICommand)
            If Equals(TabletReceiptPrinterChangeCommand, value) Then
                Return
            End If

            _TabletReceiptPrinterChangeCommand = value
            OnPropertyChanged(NameOf(TabletReceiptPrinterChangeCommand))
        End Set
        Get
            Return _TabletReceiptPrinterChangeCommand
        End Get
    End Property

    Public Property SetTabletIdCommand As ICommand
        Set(value As ICommand)
            If Equals(SetTabletIdCommand, value) Then
                Return
            End If

            _SetTabletIdCommand = value
            OnPropertyChanged(NameOf(SetTabletIdCommand))
        End Set
        Get
            Return _SetTabletIdCommand
        End Get
    End Property

    ''' <summary>
    ''' Where a property sits in this region has no effect at run time. The properties are
    ''' independent, so grouping or reordering them changes nothing.
    ''' </summary>
    Public Property GratuityNumberPadButtonCommand As ICommand
        Set(value As ICommand)
            If Equals(GratuityNumberPadButtonCommand, value) Then
                Return
            End If

            _GratuityNumberPadButtonCommand = value
            OnPropertyChanged(NameOf(GratuityNumberPadButtonCommand))
        End Set
        Get
            Return _GratuityNumberPadButtonCommand
        End Get
    End Property
    
    Public Property ChangeOrderTypeCommand As ICommand
        Set(value As ICommand)
            If Equals(ChangeOrderTypeCommand, value) Then
                Return
            End If

            _ChangeOrderTypeCommand = value
            OnPropertyChanged(NameOf(ChangeOrderTypeCommand))
        End Set
        Get
            Return _ChangeOrderTypeCommand
        End Get
    End Property

    ''' <summary>
    ''' BarRecipeSelectedCommand and BarRecipeCategorySelectedCommand differ only by the word
    ''' Category. This code cannot tell that a binding used the wrong one; the binding simply reads
    ''' the other command.
    ''' </summary>
    Public Property BarRecipeSelectedCommand As ICommand
        Set(value As ICommand)
            If Equals(BarRecipeSelectedCommand, value) Then
                Return
            End If

            _BarRecipeSelectedCommand = value
            OnPropertyChanged(NameOf(BarRecipeSelectedCommand))
        End Set
        Get
            Return _BarRecipeSelectedCommand
        End Get
    End Property

    Public Property BarRecipeCategorySelectedCommand As ICommand
        Set(value As ICommand)
            If Equals(BarRecipeCategorySelectedCommand, value) Then
                Return
            End If

            _BarRecipeCategorySelectedCommand = value
            OnPropertyChanged(NameOf(BarRecipeCategorySelectedCommand))
        End Set
        Get
            Return _BarRecipeCategorySelectedCommand
        End Get
    End Property

    ''' <summary>
    ''' This property is the first of eight properties named EditButton...: three with Bar, four
    ''' with Regular and one with MenuCategory. Each has its own field, so a screen may wire some of
    ''' them and leave the rest at Nothing.
    ''' </summary>
    Public Property EditButtonBarItemCommand As ICommand
        Set(value As ICommand)
            If Equals(EditButtonBarItemCommand, value) Then
                Return
            End If

            _EditButtonBarItemCommand = value
            OnPropertyChanged(NameOf(EditButtonBarItemCommand))
        End Set
        Get
            Return _EditButtonBarItemCommand
        End Get
    End Property

    Public Property EditButtonBarModifierCommand As ICommand
        Set(value As ICommand)
            If Equals(EditButtonBarModifierCommand, value) Then
                Return
            End If

            _EditButtonBarModifierCommand = value
            OnPropertyChanged(NameOf(EditButtonBarModifierCommand))
        End Set
        Get
            Return _EditButtonBarModifierCommand
        End Get
    End Property

    ''' <summary>
    ''' EditButtonRegularModifierLevelCommand has the same structure as this property. The two share
    ''' no field and no notification, so wiring one does not wire the other.
    ''' </summary>
    Public Property EditButtonBarModifierLevelCommand As ICommand
        Set(value As ICommand)
            If Equals(EditButtonBarModifierLevelCommand, value) Then
                Return
            End If

            _EditButtonBarModifierLevelCommand = value
            OnPropertyChanged(NameOf(EditButtonBarModifierLevelCommand))
        End Set
        Get
            Return _EditButtonBarModifierLevelCommand
        End Get
    End Property

    Public Property EditButtonRegularItemCommand As ICommand
        Set(value As ICommand)
            If Equals(EditButtonRegularItemCommand, value) Then
                Return
            End If

            _EditButtonRegularItemCommand = value
            OnPropertyChanged(NameOf(EditButtonRegularItemCommand))
        End Set
        Get
            Return _EditButtonRegularItemCommand
        End Get
    End Property

    Public Property EditButtonRegularModifierCommand As ICommand
        Set(value As ICommand)
            If Equals(EditButtonRegularModifierCommand, value) Then
                Return
            End If

            _EditButtonRegularModifierCommand = value
            OnPropertyChanged(NameOf(EditButtonRegularModifierCommand))
        End Set
        Get
            Return _EditButtonRegularModifierCommand
        End Get
    End Property

    Public Property EditButtonRegularModifierLevelCommand As ICommand
        Set(value As ICommand)
            If Equals(EditButtonRegularModifierLevelCommand, value) Then
                Return
            End If

            _EditButtonRegularModifierLevelCommand = value
            OnPropertyChanged(NameOf(EditButtonRegularModifierLevelCommand))
        End Set
        Get
            Return _EditButtonRegularModifierLevelCommand
        End Get
    End Property

    ''' <summary>
    ''' Only the Regular set has a ModifierGroup property. No EditButtonBarModifierGroupCommand
    ''' exists in this region, so code that looks one up by name finds nothing.
    ''' </summary>
    Public Property EditButtonRegularModifierGroupCommand As ICommand
        Set(value As ICommand)
            If Equals(EditButtonRegularModifierGroupCommand, value) Then
                Return
            End If

            _EditButtonRegularModifierGroupCommand = value
            OnPropertyChanged(NameOf(EditButtonRegularModifierGroupCommand))
        End Set
        Get
            Return _EditButtonRegularModifierGroupCommand
        End Get
    End Property

    Public Property EditButtonMenuCategoryCommand As ICommand
        Set(value As ICommand)
            If Equals(EditButtonMenuCategoryCommand, value) Then
                Return
            End If

            _EditButtonMenuCategoryCommand = value
            OnPropertyChanged(NameOf(EditButtonMenuCategoryCommand))
        End Set
        Get
            Return _EditButtonMenuCategoryCommand
        End Get
    End Property

    Public Property RetailSearchFilterButtonCommand As ICommand
        Set(value As ICommand)
            If Equals(RetailSearchFilterButtonCommand, value) Then
                Return
            End If

            _RetailSearchFilterButtonCommand = value
            OnPropertyChanged(NameOf(RetailSearchFilterButtonCommand))
        End Set
        Get
            Return _RetailSearchFilterButtonCommand
        End Get
    End Property

    ''' <summary>
    ''' Each split property has its own field and its own notification. Replacing one split command
    ''' leaves the other 19 bound as they were.
    ''' </summary>
    Public Property SplitByItem1To2Command As ICommand
        Set(value As ICommand)
            ' The twenty split properties pair each digit from 1 to 5 with each of the other four,
            ' giving 5 × 4 = 20. No name repeats a digit, so there is no SplitByItem1To1Command,
            ' and a lookup built from two equal digits finds no property.
            If Equals(SplitByItem1To2Command, value) Then
                Return
            End If

            _SplitByItem1To2Command = value
            OnPropertyChanged(NameOf(SplitByItem1To2Command))
        End Set
        Get
            Return _SplitByItem1To2Command
        End Get
    End Property
    Public Property SplitByItem1To3Command As ICommand
        Set(value As ICommand)
            If Equals(SplitByItem1To3Command, value) Then
                Return
            End If

            _SplitByItem1To3Command = value
            OnPropertyChanged(NameOf(SplitByItem1To3Command))
        End Set
        Get
            Return _SplitByItem1To3Command
        End Get
    End Property
    Public Property SplitByItem1To4Command As ICommand
        Set(value As ICommand)
            If Equals(SplitByItem1To4Command, value) Then
                Return
            End If

            _SplitByItem1To4Command = value
            OnPropertyChanged(NameOf(SplitByItem1To4Command))
        End Set
        Get
            Return _SplitByItem1To4Command
        End Get
    End Property
    Public Property SplitByItem1To5Command As ICommand
        Set(value As ICommand)
            If Equals(SplitByItem1To5Command, value) Then
                Return
            End If

            _SplitByItem1To5Command = value
            OnPropertyChanged(NameOf(SplitByItem1To5Command))
        End Set
        Get
            Return _SplitByItem1To5Command
        End Get
    End Property

    ''' <summary>
    ''' SplitByItem2To1Command and SplitByItem1To2Command are separate properties, so the order of
    ''' the digits matters. Storing a command in one leaves the other unchanged.
    ''' </summary>
    Public Property SplitByItem2To1Command As ICommand
        Set(value As ICommand)
            If Equals(SplitByItem2To1Command, value) Then
                Return
            End If

            _SplitByItem2To1Command = value
            OnPropertyChanged(NameOf(SplitByItem2To1Command))
        End Set
        Get
            Return _SplitByItem2To1Command
        End Get
    End Property
    Public Property SplitByItem2To3Command As ICommand
        Set(value As ICommand)
            If Equals(SplitByItem2To3Command, value) Then
                Return
            End If

            _SplitByItem2To3Command = value
            OnPropertyChanged(NameOf(SplitByItem2To3Command))
        End Set
        Get
            Return _SplitByItem2To3Command
        End Get
    End Property
    Public Property SplitByItem2To4Command As ICommand
        Set(value As ICommand)
            If Equals(SplitByItem2To4Command, value) Then
                Return
            End If

            _SplitByItem2To4Command = value
            OnPropertyChanged(NameOf(SplitByItem2To4Command))
        End Set
        Get
            Return _SplitByItem2To4Command
        End Get
    End Property
    Public Property SplitByItem2To5Command As ICommand
        Set(value As ICommand)
            If Equals(SplitByItem2To5Command, value) Then
                Return
            End If

            _SplitByItem2To5Command = value
            OnPropertyChanged(NameOf(SplitByItem2To5Command))
        End Set
        Get
            Return _SplitByItem2To5Command
        End Get
    End Property

    ''' <summary>
    ''' Each first digit owns four properties, one for each other digit. For 3 they are 3To1, 3To2,
    ''' 3To4 and 3To5, and 3To3 does not exist.
    ''' </summary>
    Public Property SplitByItem3To1Command As ICommand
        Set(value As ICommand)
            If Equals(SplitByItem3To1Command, value) Then
                Return
            End If

            _SplitByItem3To1Command = value
            OnPropertyChanged(NameOf(SplitByItem3To1Command))
        End Set
        Get
            Return _SplitByItem3To1Command
        End Get
    End Property
    Public Property SplitByItem3To2Command As ICommand
        Set(value As ICommand)
            If Equals(SplitByItem3To2Command, value) Then
                Return
            End If

            _SplitByItem3To2Command = value
            OnPropertyChanged(NameOf(SplitByItem3To2Command))
        End Set
        Get
            Return _SplitByItem3To2Command
        End Get
    End Property
    Public Property SplitByItem3To4Command As ICommand
        Set(value As ICommand)
            If Equals(SplitByItem3To4Command, value) Then
                Return
            End If

            _SplitByItem3To4Command = value
            OnPropertyChanged(NameOf(SplitByItem3To4Command))
        End Set
        Get
            Return _SplitByItem3To4Command
        End Get
    End Property
    Public Property SplitByItem3To5Command As ICommand
        Set(value As ICommand)
            If Equals(SplitByItem3To5Command, value) Then
                Return
            End If

            _SplitByItem3To5Command = value
            OnPropertyChanged(NameOf(SplitByItem3To5Command))
        End Set
        Get
            Return _SplitByItem3To5Command
        End Get
    End Property

    ''' <summary>
    ''' Assigning all twenty split properties in one pass raises at most twenty notifications. Only
    ''' properties whose stored command differs from the assigned one raise a notification.
    ''' </summary>
    Public Property SplitByItem4To1Command As ICommand
        Set(value As ICommand)
            If Equals(SplitByItem4To1Command, value) Then
                Return
            End If

            _SplitByItem4To1Command = value
            OnPropertyChanged(NameOf(SplitByItem4To1Command))
        End Set
        Get
            Return _SplitByItem4To1Command
        End Get
    End Property
    Public Property SplitByItem4To2Command As ICommand
        Set(value As ICommand)
            If Equals(SplitByItem4To2Command, value) Then
                Return
            End If

            _SplitByItem4To2Command = value
            OnPropertyChanged(NameOf(SplitByItem4To2Command))
        End Set
        Get
            Return _SplitByItem4To2Command
        End Get
    End Property
    Public Property SplitByItem4To3Command As ICommand
        Set(value As ICommand)
            If Equals(SplitByItem4To3Command, value) Then
                Return
            End If

            _SplitByItem4To3Command = value
            OnPropertyChanged(NameOf(SplitByItem4To3Command))
        End Set
        Get
            Return _SplitByItem4To3Command
        End Get
    End Property
    Public Property SplitByItem4To5Command As ICommand
        Set(value As ICommand)
            If Equals(SplitByItem4To5Command, value) Then
                Return
            End If

            _SplitByItem4To5Command = value
            OnPropertyChanged(NameOf(SplitByItem4To5Command))
        End Set
        Get
            Return _SplitByItem4To5Command
        End Get
    End Property

    ''' <summary>
    ''' The group for 5 closes the split properties. It has no 5To5, and its last member is 5To4.
    ''' </summary>
    Public Property SplitByItem5To1Command As ICommand
        Set(value As ICommand)
            If Equals(SplitByItem5To1Command, value) Then
                Return
            End If

            _SplitByItem5To1Command = value
            OnPropertyChanged(NameOf(SplitByItem5To1Command))
        End Set
        Get
            Return _SplitByItem5To1Command
        End Get
    End Property
    Public Property SplitByItem5To2Command As ICommand
        Set(value As ICommand)
            If Equals(SplitByItem5To2Command, value) Then
                Return
            End If

            _SplitByItem5To2Command = value
            OnPropertyChanged(NameOf(SplitByItem5To2Command))
        End Set
        Get
            Return _SplitByItem5To2Command
        End Get
    End Property
    Public Property SplitByItem5To3Command As ICommand
        Set(value As ICommand)
            If Equals(SplitByItem5To3Command, value) Then
                Return
            End If

            _SplitByItem5To3Command = value
            OnPropertyChanged(NameOf(SplitByItem5To3Command))
        End Set
        Get
            Return _SplitByItem5To3Command
        End Get
    End Property
    Public Property SplitByItem5To4Command As ICommand
        Set(value As ICommand)
            If Equals(SplitByItem5To4Command, value) Then
                Return
            End If

            _SplitByItem5To4Command = value
            OnPropertyChanged(NameOf(SplitByItem5To4Command))
        End Set
        Get
            Return _SplitByItem5To4Command
        End Get
    End Property

    ''' <summary>
    ''' TransferServerCommand shares nothing with the split properties above. Changing any of those
    ''' does not notify for this name, and changing this one does not notify for theirs.
    ''' </summary>
    Public Property TransferServerCommand As ICommand
        Set(value As ICommand)
            If Equals(TransferServerCommand, value) Then
                Return
            End If

            _TransferServerCommand = value
            OnPropertyChanged(NameOf(TransferServerCommand))
        End Set
        Get
            Return _TransferServerCommand
        End Get
    End Property

    ''' <summary>
    ''' ModifierLevelCommand is distinct from the two EditButton...ModifierLevelCommand properties.
    ''' None of the three reads or sets another.
    ''' </summary>
    Public Property ModifierLevelCommand As ICommand
        Set(value As ICommand)
            If Equals(ModifierLevelCommand, value) Then
                Return
            End If

            _ModifierLevelCommand = value
            OnPropertyChanged(NameOf(ModifierLevelCommand))
        End Set
        Get
            Return _ModifierLevelCommand
        End Get
    End Property
    Public Property RemovedItemReasonCommand As ICommand
        Set(value As ICommand)
            If Equals(RemovedItemReasonCommand, value) Then
                Return
            End If

            _RemovedItemReasonCommand = value
            OnPropertyChanged(NameOf(RemovedItemReasonCommand))
        End Set
        Get
            Return _RemovedItemReasonCommand
        End Get
    End Property

    Public Property ItemQtyCommand As ICommand
        Set(value As ICommand)
            If Equals(ItemQtyCommand, value) Then
                Return
            End If

            _ItemQtyCommand = value
            OnPropertyChanged(NameOf(ItemQtyCommand))
        End Set
        Get
            Return _ItemQtyCommand
        End Get
    End Property

    ''' <summary>
    ''' A binding that names this property reads Nothing until a command has been assigned. After
    ''' that it reads whatever the last differing assignment stored.
    ''' </summary>
    Public Property GuestCheckButtonCommand As ICommand
        Set(value As ICommand)
            If Equals(GuestCheckButtonCommand, value) Then
                Return
            End If

            _GuestCheckButtonCommand = value
            OnPropertyChanged(NameOf(GuestCheckButtonCommand))
        End Set
        Get
            Return _GuestCheckButtonCommand
        End Get
    End Property

    ''' <summary>
    ''' This follows the same compare, store, notify pattern as the ICommand properties, with
    ''' RelayCommand on both the getter and the setter. The field declaration and this property have
    ''' to change type together, or the assignment and return no longer match.
    ''' </summary>
    Public Property RecallButtonCommand As CommunityToolkit.Mvvm.Input.RelayCommand
        Set(value As CommunityToolkit.Mvvm.Input.RelayCommand)
            ' Both sides of this comparison are RelayCommand references, and Object.Equals treats
            ' them as it treats any other objects.
            If Equals(RecallButtonCommand, value) Then
                Return
            End If

            ' Only a RelayCommand, or Nothing, can end up in this field. An ICommand of another
            ' type has to be converted before it is assigned, and converting an object that is not
            ' a RelayCommand fails.
            _RecallButtonCommand = value
            OnPropertyChanged(NameOf(RecallButtonCommand))
        End Set
        Get
            ' Because the property is typed RelayCommand, code holding the view model can call
            ' NotifyCanExecuteChanged on the stored command without a cast, once it has checked
            ' that the command is not Nothing. Bindings still see an ICommand, because
            ' RelayCommand implements that interface.
            Return _RecallButtonCommand
        End Get
    End Property

    ''' <summary>
    ''' MenuCategoriesCommand, RegularMenuItemsCommand and BarMenuItemsCommand are three independent
    ''' commands. Swapping which command sits in which property takes one assignment per property,
    ''' and each assignment raises its own notification.
    ''' </summary>
    Public Property MenuCategoriesCommand As ICommand
        Set(value As ICommand)
            If Equals(MenuCategoriesCommand, value) Then
                Return
            End If

            _MenuCategoriesCommand = value
            OnPropertyChanged(NameOf(MenuCategoriesCommand))
        End Set
        Get
            Return _MenuCategoriesCommand
        End Get
    End Property

    Public Property RegularMenuItemsCommand As ICommand
        Set(value As ICommand)
            If Equals(RegularMenuItemsCommand, value) Then
                Return
            End If

            _RegularMenuItemsCommand = value
            OnPropertyChanged(NameOf(RegularMenuItemsCommand))
        End Set
        Get
            Return _RegularMenuItemsCommand
        End Get
    End Property

    Public Property BarMenuItemsCommand As ICommand
        Set(value As ICommand)
            If Equals(BarMenuItemsCommand, value) Then
                Return
            End If

            _BarMenuItemsCommand = value
            OnPropertyChanged(NameOf(BarMenuItemsCommand))
        End Set
        Get
            Return _BarMenuItemsCommand
        End Get
    End Property

    ''' <summary>
    ''' Bindings must use the full name ModifierButtonCommandNew, suffix included, because the
    ''' notification is raised under exactly that name.
    ''' </summary>
    Public Property ModifierButtonCommandNew As ICommand
        Set(value As ICommand)
            ' Only the name with the New suffix exists in this region. A binding to
            ' ModifierButtonCommand finds no property here.
            If Equals(ModifierButtonCommandNew, value) Then
                Return
            End If

            _ModifierButtonCommandNew = value
            OnPropertyChanged(NameOf(ModifierButtonCommandNew))
        End Set
        Get
            Return _ModifierButtonCommandNew
        End Get
    End Property

    ''' <summary>
    ''' BarPrepCommand has its own field, separate from the other properties whose names contain
    ''' Bar. Assigning it leaves those properties and their notifications untouched.
    ''' </summary>
    Public Property BarPrepCommand As ICommand
        Set(value As ICommand)
            If Equals(BarPrepCommand, value) Then
                ' Assigning BarPrepCommand the command it already holds, for example during a
                ' repeated setup, ends here without a notification.
                Return
            End If

            _BarPrepCommand = value
            OnPropertyChanged(NameOf(BarPrepCommand))
        End Set
        Get
            Return _BarPrepCommand
        End Get
    End Property

#End Region

End Class
End Namespace
