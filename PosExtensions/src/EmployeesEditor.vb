' Creates a new employee user with placeholder details and an optional permission, and works out
' the next login number for that user. AddNewEmployee first asks GetNextAvailableLoginId for a
' login one above the current highest. It then inserts the user and its permission mapping inside
' one transaction. Both methods log any error and return a fallback value rather than throwing.
Imports System.Data.Entity
Imports LormeTia
Imports System.Data.SqlClient
Imports SettingsHelpers

Public Class EmployeesEditor

    Public Shared Async Function AddNewEmployee(selectedPermissionId As Integer) As Task(Of Integer)
        Try
            Using db As New AppDBContext()
                ' The login is computed by its own context and query before the transaction
                ' begins, so that read is not part of the transaction below.
                Dim User As New User With {
                    .FirstName = "New",
                    .LastName = "Employee",
                    .LoginId = Await GetNextAvailableLoginId()
                }
                User.LanguageId = _translations.GetDefaultLanguageID()
                ' The remaining text fields are filled with "-" as placeholders.
                User.AlternatePhone = "-"
                User.AutoInsuranceCompany = "-"
                User.AutoInsuranceId = "-"
                User.DriverLicenseId = "-"
                User.iButtonSN = "-"
                User.MobilePhone = "-"
                User.PagerNumber = "-"
                User.PagerPin = "-"
                User.Salutation = "-"
                User.Suffix = "-"
                User.EmailAddress = "-"
                User.Country = "-"
                User.FaxNumber = "-"

                Dim newUser As User = User
                Using tx As DbContextTransaction = db.Database.BeginTransaction()
                    db.Users.Add(newUser)
                    ' This first save must come before the mapping is built, because it fills in
                    ' the generated UserId that the mapping refers to.
                    Await db.SaveChangesAsync()

                    Dim newUserid As Integer = newUser.UserId

                    ' A permission id of 0 or less adds no mapping, but the user is still created.
                    If selectedPermissionId > 0 Then
                        Dim pm As New PermissionMapping With {
                            .UserId = newUser.UserId,
                            .PermissionId = selectedPermissionId
                        }
                        db.PermissionMapping.Add(pm)
                    End If

                    ' If this second save fails, the transaction is rolled back, so the user from the
                    ' first save is not kept, and the function returns 0.
                    Await db.SaveChangesAsync()
                    tx.Commit()

                    Return newUserid
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "AddNewEmployee", "C:\Users\Developer\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Back Office\EmployeesEditor.vb", 43)
            ' A return value of 0 means that no employee was kept.
            Return 0
        End Try
    End Function

    Public Shared Async Function GetNextAvailableLoginId() As Task(Of Integer)
        Try
            Using db As New AppDBContext()
                ' DefaultIfEmpty(1) makes an empty Users table yield 1, so the first login handed
                ' out is 2. Otherwise, a highest LoginId of 57 gives 58.
                Dim maxId As Integer = Await (From x In db.Users
                             Select x.LoginId).DefaultIfEmpty(1).MaxAsync()
                Return maxId + 1
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetNextAvailableLoginId", "C:\Users\Developer\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Back Office\EmployeesEditor.vb", 55)
            ' On error the fallback login is 1.
            Return 1
        End Try
    End Function

End Class
