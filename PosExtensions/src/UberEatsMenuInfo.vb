Imports LormeTia

''' <summary>
''' Carries the client secret alongside the menu data, so copying or logging this object carries the
''' secret too. String properties start empty and every list starts as a new empty list, so an unset
''' list reads as empty rather than Nothing. VatTax defaults to False.
''' </summary>
Public Class UberEatsMenuInfo

#Region "Constructors"

#End Region

#Region "Properties"

	''' <summary>
	''' Client credential ID
	''' </summary>
	Public Property ClientId As String = ""

	''' <summary>
	''' Client credential secret
	''' </summary>
	Public Property ClientSecret As String = ""

	''' <summary>
	''' Store Id set in Uber Eats store settings
	''' </summary>
	Public Property UberEatsStoreId As String = ""

	''' <summary>
	''' Store Id set in POS store settings
	''' </summary>
	Public Property PosStoreId As String = ""

	''' <summary>
	''' Determines whether or not VAT tax has been applied
	''' </summary>
	Public Property VatTax As Boolean

	''' <summary>
	''' List of regular menu items
	''' </summary>
	Public Property RegularMenuItems As List(Of RegularMenu) = New List(Of RegularMenu)

	''' <summary>
	''' List of optionals
	''' </summary>
	Public Property Optionals As List(Of _Optional) = New List(Of _Optional)

	''' <summary>
	''' List of optional groups
	''' </summary>
	Public Property OptionalGroups As List(Of OptionalGroup) = New List(Of OptionalGroup)

	''' <summary>
	''' List of optional levels
	''' </summary>
	Public Property OptionalLevels As List(Of OptionalLevel) = New List(Of OptionalLevel)

	''' <summary>
	''' List of bar menu items
	''' </summary>
	Public Property BarMenuItems As List(Of BarMenu) = New List(Of BarMenu)

	''' <summary>
	''' List of bar prep items
	''' </summary>
	Public Property BarPrepItems As List(Of BarPrep) = New List(Of BarPrep)

	''' <summary>
	''' List of bar optionals
	''' </summary>
	Public Property BarOptionals As List(Of BarOptional) = New List(Of BarOptional)

	''' <summary>
	''' List of menu categories
	''' </summary>
	Public Property MenuCategories As List(Of MenuCategory) = New List(Of MenuCategory)

	''' <summary>
	''' List of menu optional assignments
	''' </summary>
	Public Property MenuOptionalAssignments As List(Of MenuOptionalAssignment) = New List(Of MenuOptionalAssignment)

	''' <summary>
	''' List of taxes applied
	''' </summary>
	Public Property Taxes As List(Of Tax) = New List(Of Tax)

#End Region

#Region "Methods"

#End Region

End Class
