' Routes each on-screen keyboard press to the text property bound to the focused input, either
' appending the key or removing the last character, then refreshes the main phone number's error
' flag. The two validators apply the same rule to the main and alternate phone text: blank text is
' invalid, and when phoneNumberVerifyLength is set, a cleaned number shorter than
' phoneNumberRequiredLength is invalid. Address fields are edited on SelectedCustomerDetail and
' personal fields on SelectedCustomer, so those objects must be set before their inputs receive
' keys. Exceptions are logged and not rethrown.
Imports PosExtensions.CustomExtensions
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Namespace ViewModels.CustomerInfo
Partial Public Class CustomerInfoViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

#Region "On Screen Keyboard Handler"

    ''' <summary>
    ''' The target field is chosen by ActiveElementName compared in lowercase, so element names
    ''' match regardless of case. An unrecognised name edits nothing, but the phone error flag is
    ''' still recomputed.
    ''' </summary>
    Private Sub CustomerInfoKeyboardButtonClicked(key As String)

        Try
            ' Only the exact lowercase text "backspace" deletes. Any other string, including
            ' "Backspace" or a multi-character key, is appended to the field as it is.
            Dim doBackSpace = (key = "backspace")

            ' If ActiveElementName is Nothing, ToString throws, the catch logs it, and no field
            ' changes.
            Select Case ActiveElementName.ToString.ToLower

                Case "txtphone"
                    If (doBackSpace) Then
                        ' Len returns 0 for Nothing or empty text, so the guard keeps Left from
                        ' getting a negative length. For example, "555" becomes Left("555", 2) =
                        ' "55".
                        If Len(PhoneNumberText) > 0 Then PhoneNumberText = Left(PhoneNumberText, Len(PhoneNumberText) - 1)
                    Else
                        ' VB's & treats Nothing as an empty string, so pressing "5" on a Nothing
                        ' field gives "5".
                        PhoneNumberText &= key
                    End If

                Case "txtalternatephone"
                    If (doBackSpace) Then
                        If Len(AlternatePhoneText) > 0 Then AlternatePhoneText = Left(AlternatePhoneText, Len(AlternatePhoneText) - 1)
                    Else
                        AlternatePhoneText &= key
                    End If

                Case "txtmessagesubject"
                    If (doBackSpace) Then
                        If Len(EmailSmsMessageSubject) > 0 Then EmailSmsMessageSubject = Left(EmailSmsMessageSubject, Len(EmailSmsMessageSubject) - 1)
                    Else
                        EmailSmsMessageSubject &= key
                    End If

                Case "txtmessagebody"
                    If (doBackSpace) Then
                        If Len(EmailSmsMessageBody) > 0 Then EmailSmsMessageBody = Left(EmailSmsMessageBody, Len(EmailSmsMessageBody) - 1)
                    Else
                        EmailSmsMessageBody &= key
                    End If

                Case "txtcustomersearch"
                    If (doBackSpace) Then
                        If Len(CustomerSearchFilter) > 0 Then CustomerSearchFilter = Left(CustomerSearchFilter, Len(CustomerSearchFilter) - 1)
                    Else
                        CustomerSearchFilter &= key
                    End If

                ' The customer's own fields follow. If SelectedCustomer is Nothing, the property
                ' access throws and the error is only logged.
                Case "txtlastname"
                    If (doBackSpace) Then
                        If Len(SelectedCustomer.LastName) > 0 Then SelectedCustomer.LastName = Left(SelectedCustomer.LastName, Len(SelectedCustomer.LastName) - 1)
                    Else
                        SelectedCustomer.LastName &= key
                    End If

                Case "txtfirstname"
                    If (doBackSpace) Then
                        If Len(SelectedCustomer.FirstName) > 0 Then SelectedCustomer.FirstName = Left(SelectedCustomer.FirstName, Len(SelectedCustomer.FirstName) - 1)
                    Else
                        SelectedCustomer.FirstName &= key
                    End If

                ' The address fields follow. They write to SelectedCustomerDetail, which
                ' CustomerDetailSelected sets and which is Nothing when no address matched. In
                ' that case each key press here is logged as an error.
                Case "txtaddressstreetnumber"
                    If (doBackSpace) Then
                        If Len(SelectedCustomerDetail.StreetNumber) > 0 Then SelectedCustomerDetail.StreetNumber = Left(SelectedCustomerDetail.StreetNumber, Len(SelectedCustomerDetail.StreetNumber) - 1)
                    Else
                        SelectedCustomerDetail.StreetNumber &= key
                    End If

                Case "txtaddressstreet"
                    If (doBackSpace) Then
                        If Len(SelectedCustomerDetail.Street) > 0 Then SelectedCustomerDetail.Street = Left(SelectedCustomerDetail.Street, Len(SelectedCustomerDetail.Street) - 1)
                    Else
                        SelectedCustomerDetail.Street &= key
                    End If

                Case "txtaddressstreet2"
                    If (doBackSpace) Then
                        If Len(SelectedCustomerDetail.Street2) > 0 Then SelectedCustomerDetail.Street2 = Left(SelectedCustomerDetail.Street2, Len(SelectedCustomerDetail.Street2) - 1)
                    Else
                        SelectedCustomerDetail.Street2 &= key
                    End If

                Case "txtaddressstreet3"
                    If (doBackSpace) Then
                        If Len(SelectedCustomerDetail.Street3) > 0 Then SelectedCustomerDetail.Street3 = Left(SelectedCustomerDetail.Street3, Len(SelectedCustomerDetail.Street3) - 1)
                    Else
                        SelectedCustomerDetail.Street3 &= key
                    End If

                Case "txtaddressnotes"
                    If (doBackSpace) Then
                        If Len(SelectedCustomerDetail.Notes) > 0 Then SelectedCustomerDetail.Notes = Left(SelectedCustomerDetail.Notes, Len(SelectedCustomerDetail.Notes) - 1)
                    Else
                        SelectedCustomerDetail.Notes &= key
                    End If

                Case "txtlocationname"
                    If (doBackSpace) Then
                        If Len(SelectedCustomerDetail.LocationName) > 0 Then SelectedCustomerDetail.LocationName = Left(SelectedCustomerDetail.LocationName, Len(SelectedCustomerDetail.LocationName) - 1)
                    Else
                        SelectedCustomerDetail.LocationName &= key
                    End If

                Case "txtcity"
                    If (doBackSpace) Then
                        If Len(SelectedCustomerDetail.City) > 0 Then SelectedCustomerDetail.City = Left(SelectedCustomerDetail.City, Len(SelectedCustomerDetail.City) - 1)
                    Else
                        SelectedCustomerDetail.City &= key
                    End If

                ' The state input edits the Region property.
                Case "txtstate"
                    If (doBackSpace) Then
                        If Len(SelectedCustomerDetail.Region) > 0 Then SelectedCustomerDetail.Region = Left(SelectedCustomerDetail.Region, Len(SelectedCustomerDetail.Region) - 1)
                    Else
                        SelectedCustomerDetail.Region &= key
                    End If

                Case "txtpostalcode"
                    If (doBackSpace) Then
                        If Len(SelectedCustomerDetail.PostalCode) > 0 Then SelectedCustomerDetail.PostalCode = Left(SelectedCustomerDetail.PostalCode, Len(SelectedCustomerDetail.PostalCode) - 1)
                    Else
                        SelectedCustomerDetail.PostalCode &= key
                    End If

                ' This is the customer-level AdditionalNotes. txtaddressnotes above edits the
                ' selected address's own Notes.
                Case "txtnotes"
                    If (doBackSpace) Then
                        If Len(SelectedCustomer.AdditionalNotes) > 0 Then SelectedCustomer.AdditionalNotes = Left(SelectedCustomer.AdditionalNotes, Len(SelectedCustomer.AdditionalNotes) - 1)
                    Else
                        SelectedCustomer.AdditionalNotes &= key
                    End If

                Case "txtemail"
                    If (doBackSpace) Then
                        If Len(SelectedCustomer.Email) > 0 Then SelectedCustomer.Email = Left(SelectedCustomer.Email, Len(SelectedCustomer.Email) - 1)
                    Else
                        SelectedCustomer.Email &= key
                    End If

                Case "txtuserdefinedfield1"
                    If (doBackSpace) Then
                        If Len(SelectedCustomer.UserDefinedField1) > 0 Then SelectedCustomer.UserDefinedField1 = Left(SelectedCustomer.UserDefinedField1, Len(SelectedCustomer.UserDefinedField1) - 1)
                    Else
                        SelectedCustomer.UserDefinedField1 &= key
                    End If

                Case "txtuserdefinedfield2"
                    If (doBackSpace) Then
                        If Len(SelectedCustomer.UserDefinedField2) > 0 Then SelectedCustomer.UserDefinedField2 = Left(SelectedCustomer.UserDefinedField2, Len(SelectedCustomer.UserDefinedField2) - 1)
                    Else
                        SelectedCustomer.UserDefinedField2 &= key
                    End If

                Case "txtuserdefinedfield3"
                    If (doBackSpace) Then
                        If Len(SelectedCustomer.UserDefinedField3) > 0 Then SelectedCustomer.UserDefinedField3 = Left(SelectedCustomer.UserDefinedField3, Len(SelectedCustomer.UserDefinedField3) - 1)
                    Else
                        SelectedCustomer.UserDefinedField3 &= key
                    End If

            End Select

            ' Runs after every key press, whichever field was edited, so the error indicator
            ' always reflects the current PhoneNumberText. The alternate phone is not checked
            ' here.
            DataEntryPhoneNumberErrorVisible = Not PhoneNumberIsValid()

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    ' Checks for a valid phone number
    Private Function PhoneNumberIsValid() As Boolean
        ' Assigning the function name sets the result that is returned when neither check below
        ' returns False. That happens when the text is non-blank and either length checking is off
        ' or the cleaned number is long enough.
        PhoneNumberIsValid = True

        Try
            ' Trim makes whitespace-only text count as blank, so "   " is invalid.
            If Len(Trim(PhoneNumberText)) = 0 Then
                Return False
            End If
            If phoneNumberVerifyLength Then
                ' The length is measured on the CleanPhoneNumber result, not on the raw text. For
                ' example, with a required length of 10, a cleaned result of 9 characters is
                ' invalid.
                If Len(PosExtensions._customerInfo.CleanPhoneNumber(PhoneNumberText)) < phoneNumberRequiredLength Then Return False
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failure during validation counts as valid, so the error indicator is hidden rather
            ' than shown.
            Return True
        End Try

    End Function

    ' Checks for a valid alternate phone number
    Private Function AlternatePhoneIsValid() As Boolean
        ' Applies the same blank and cleaned-length rules as PhoneNumberIsValid to
        ' AlternatePhoneText, with the same True result on an exception.
        AlternatePhoneIsValid = True

        Try
            If Len(Trim(AlternatePhoneText)) = 0 Then
                Return False
            End If
            If phoneNumberVerifyLength Then
                If Len(PosExtensions._customerInfo.CleanPhoneNumber(AlternatePhoneText)) < phoneNumberRequiredLength Then Return False
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return True
        End Try
    End Function

#End Region

End Class
End Namespace
