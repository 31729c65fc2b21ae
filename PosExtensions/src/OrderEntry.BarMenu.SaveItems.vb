' Saves and loads bar menu records for order entry. A special is inserted with a hand-built SQL
' string run through mAdo, and its new key is then read back by a separate parameterized query.
' Modifiers, prep items and menu items are saved through a short-lived AppDBContext: a key of 0
' means add, any other key means update. Every method catches its own exceptions, logs them and
' returns 0, False or Nothing instead of throwing, so callers must check the result.
Imports System.Data.Entity
Imports LormeTia

Partial Public Class OrderEntry

    Public Shared Async Function InsertBarMenuSpecialAndReturnID(BarMenuSpecial As BarMenuSpecial) As Task(Of Integer)
        Dim Sql As String
        Dim SpecialPriceId As Integer = 0

        Try
            Sql = "Insert Into BarMenuSpecials (SpecialName,SpecialType,BarCategoryId,BarItemId,StartTime,EndTime,DayOfWeek,PriceMethod,Amount,"
            Sql = Sql & "ApplyDiscountOptionals,ShowOnList,Disable) Values('"
            With BarMenuSpecial
                ' Doubling single quotes keeps the literal closed, so Happy Hour's is written as
                ' 'Happy Hour''s'; a Nothing name is stored as an empty string.
                Sql = Sql & If(.SpecialName, "").Replace("'", "''") & "', "
                ' Math.Abs turns a negative value into its positive, so -1 is stored as 1.
                Sql = Sql & Math.Abs(.SpecialTypeNumeric).ToString & ", "
                Sql = Sql & .BarCategoryId.ToString & ", "
                Sql = Sql & .BarItemId.ToString & ", '"
                Sql = Sql & Utilities.MiscUtilities.MakeUSDateNoDateChar(.StartTime).ToString & "', '"
                Sql = Sql & Utilities.MiscUtilities.MakeUSDateNoDateChar(.EndTime).ToString & "', "
                Sql = Sql & .DayOfWeek.ToString & ", "
                Sql = Sql & .PriceMethod.Value.ToString & ", "
                ' Str always writes a period as the decimal separator and puts a leading space
                ' before non-negative numbers, so 4.5 becomes " 4.5" whatever the culture.
                Sql = Sql & Microsoft.VisualBasic.Conversion.Str(.Amount) & ", "
                ' In VB CInt(True) is -1, so Abs stores True as 1 and False as 0.
                Sql = Sql & Math.Abs(CInt(.ApplyDiscountOptionals.Value)).ToString & ", "
                Sql = Sql & Math.Abs(CInt(.ShowOnList.Value)).ToString & ", "
                Sql = Sql & Math.Abs(CInt(.Disable.Value)).ToString
            End With
            Sql = Sql & ")"
            Await mAdo.SqlExecuteAsync(Sql)

            'Get New AutokeyValue
            Sql = "Select Top 1 SpecialPriceID From BarMenuSpecials Where SpecialName = @SpecialName Order By SpecialPriceID Desc "
            Using cn As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                cn.Open()
                Dim Cmd As New SqlClient.SqlCommand(Sql, cn)
                ' The name is the only link back to the row just inserted, so if several specials
                ' share that name, the one with the highest SpecialPriceID is returned.
                Cmd.Parameters.AddWithValue("@SpecialName", If(BarMenuSpecial.SpecialName, ""))

                Dim Dt As Data.SqlClient.SqlDataReader = Await Cmd.ExecuteReaderAsync()
                ' Top 1 yields at most one row; if none is found, SpecialPriceId stays 0, the same
                ' value returned on error.
                While Await Dt.ReadAsync
                    SpecialPriceId = Common.DbHelpers.IntOrDefault(Dt.Item("SpecialPriceID"), 0)
                End While

                Cmd.Dispose()
                Dt.Close()
                cn.Close()
                cn.Dispose()
            End Using
            Return SpecialPriceId

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "InsertBarMenuSpecialAndReturnID")
            Return 0
        End Try

    End Function


    Public Shared Async Function SaveBarModifier(barModifier As BarOptional) As Task(Of Integer)

        Try
            Using _db As New LormeTia.AppDBContext
                ' A key of 0 means a new row; after SaveChanges, Entity Framework fills in the
                ' generated key, which is returned below.
                If barModifier.BarOptionalId = 0 Then
                    _db.BarModifiers.Add(barModifier)
                Else
                    ' Modified marks every property as changed, so the whole row is overwritten
                    ' with the values on the passed object.
                    _db.Entry(barModifier).State = Entity.EntityState.Modified
                End If
                Await _db.SaveChangesAsync()
            End Using

            Return barModifier.BarOptionalId

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "SaveBarModifier")
            Return 0
        End Try

    End Function


    Public Shared Async Function SaveBarPrep(barPrep As BarPrep) As Task(Of Integer)

        Try
            Using _db As New LormeTia.AppDBContext

                ' The second-language fields are overwritten with the primary text on each save,
                ' and an empty PrepText falls back to the prep name first.
                barPrep.Language2 = barPrep.BarPrepName
                If barPrep.PrepText Is Nothing OrElse barPrep.PrepText.Length = 0 Then
                    barPrep.PrepText = barPrep.BarPrepName
                End If
                barPrep.PrepTextLanguage2 = barPrep.PrepText

                If barPrep.BarPrepId = 0 Then
                    _db.BarPrepItems.Add(barPrep)
                Else
                    _db.Entry(barPrep).State = Entity.EntityState.Modified
                End If
                Await _db.SaveChangesAsync()
            End Using

            Return barPrep.BarPrepId

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "SaveBarPrep")
            Return 0
        End Try

    End Function


    Public Shared Async Function AddBarMenuItem(barMenu As BarMenu) As Task(Of Integer)

        Try
            Using _db As New LormeTia.AppDBContext
                _db.BarMenuItems.Add(barMenu)
                Await _db.SaveChangesAsync()
            End Using

            ' BarItemId holds the key generated by SaveChanges; a failure returns 0 instead.
            Return barMenu.BarItemId

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "AddBarMenuItem")
            Return 0
        End Try

    End Function

    Public Shared Async Function UpdateBarMenuItem(barMenu As BarMenu) As Task(Of Boolean)

        Try
            Using _db As New LormeTia.AppDBContext
                _db.Entry(barMenu).State = Entity.EntityState.Modified
                Await _db.SaveChangesAsync()
            End Using

            Return True

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "UpdateBarMenuItem")
            Return False
        End Try

    End Function

    Public Shared Async Function GetBarMenuSpecial(specialPriceId As Integer) As Task(Of BarMenuSpecial)

        Try
            Using _db As New LormeTia.AppDBContext
                ' FirstOrDefaultAsync gives Nothing when no special has this ID, which callers
                ' cannot tell apart from the Nothing returned on error.
                Dim spec As BarMenuSpecial = Await (From x In _db.BarMenuSpecials
                                                 Where x.SpecialPriceId = specialPriceId).FirstOrDefaultAsync()
                Return spec
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "GetBarMenuSpecial")
            Return Nothing
        End Try

    End Function


End Class
