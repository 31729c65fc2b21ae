' Reads and maintains screen text translations kept in a ForeignLanguages table, where each row
' holds an English phrase, a screen ID and one column per language (Language1 to Language26), with
' language 0 meaning English. GetDefaultLanguageID reads the current language from device
' preferences, and TranStr uses it to look a phrase up at run time, calling
' InsertMissingTranslation to add a row when none exists. InsertMissingTranslation, and
' AutoFillTranslations through CheckForExistingTranslation, fill empty language columns by copying
' values already stored on other rows with the same English text. The other methods load
' translation and Languages rows for lists and editors. Most open their own SqlConnection per
' query, most lookups compare English text in upper case, and failures are logged through ErrorLog
' and turned into False, Nothing or the input text instead of being thrown.
Imports System.Data.SqlClient
Imports LormeTia
Imports Microsoft.VisualBasic.Strings
Imports Microsoft.VisualBasic.Information
Imports SettingsHelpers

''' <summary>
''' Every member is Shared and the class declares no fields, so its only state is the preferences
''' store, the registry and the database.
''' </summary>
Public Class _translations
    ''' <summary>
    ''' Reads the "DefaultLanguageId" preference, which is stored as text and defaults to "0"
    ''' (English) when unset. A numeric value goes through CInt, which rounds, so "3" yields 3 and
    ''' "2.5" yields 2. A non-numeric value, or any exception from the preferences store, yields 0.
    ''' TranStr and TranslationsByDefaultLanguageID call this on every use, so a changed preference
    ''' takes effect on the next call.
    ''' </summary>
    Public Shared Function GetDefaultLanguageID() As Integer
        Try
            Dim defLang = Xamarin.Essentials.Preferences.Get("DefaultLanguageId", "0")
            If IsNumeric(defLang) Then
                Return CInt(defLang)
            Else
                Return 0
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Writes one translated string into the Language&lt;LanguageID&gt; column of the row whose
    ''' English text and screen match exactly, with no upper-case folding as the lookups use. A
    ''' Nothing TranslatedText or EnglishText makes ToString throw, which lands in the Catch and
    ''' returns False. Otherwise True is returned once mAdo.DoSqlForeignLanguages has run without
    ''' throwing.
    ''' </summary>
    Public Shared Function SaveTranslation(translation As Translation) As Boolean
        Try
            Dim sql As String = String.Empty
            Dim translationText As String = String.Empty
            Dim englishText As String = String.Empty
            translationText = translation.TranslatedText.ToString & String.Empty
            englishText = translation.EnglishText.ToString
            ' Single quotes are doubled because both values are placed inside SQL string literals,
            ' so "O'Neil" becomes "O''Neil" and the statement still parses.
            translationText = translationText.Replace("'", "''")
            englishText = englishText.Replace("'", "''")
            If Not translationText Is Nothing Then
                ' The column name comes from LanguageID, so an ID of 5 targets Language5. The
                ' translation goes into an N'' (Unicode) literal, while the English text uses a
                ' plain literal. ScreenID is passed through CInt so its number appears in the
                ' WHERE clause.
                sql = "Update ForeignLanguages Set Language" & translation.LanguageID.ToString & "=N'" & translationText & "' Where EnglishText='" & englishText.ToString & "' And ScreenID = " & CInt(translation.ScreenID).ToString
                mAdo.DoSqlForeignLanguages(sql)
            End If
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds one TranslationsReference per entry of languagesInUse, in input order. Each reference
    ''' holds every ForeignLanguages row projected to its English text, that language's column and
    ''' its screen ID. One AppDBContext serves all languages and is disposed when the Using block
    ''' ends. The ToList calls pull the rows into memory first, so the returned objects don't depend
    ''' on the context. Any exception returns Nothing rather than a partial list.
    ''' </summary>
    Public Shared Function Translations(languagesInUse As List(Of Integer?)) As IEnumerable(Of TranslationsReference)
        Try
            Using db As New LormeTia.AppDBContext()
                Dim translationsList As New List(Of TranslationsReference)
                For Each languageID In languagesInUse
                    Dim translationsRef As New TranslationsReference
                    translationsRef.LanguageID = languageID
                    ' The 26 cases differ only in which LanguageN column they project. A Nothing
                    ' entry, or an ID outside 1 to 26 (0 for English included), matches no case,
                    ' so its reference is still added but with an empty Transations list. A
                    ' further language column would need its own case here and a wider loop in
                    ' InsertMissingTranslation.
                    Select Case languageID
                        Case 1
                            ' The whole table is read with no screen filter, so a phrase used on
                            ' several screens appears once per screen row.
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language1, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                ' English text is upper-cased so entries line up with the Upper()
                                ' comparisons used by the SQL lookups in this class. ForeignText
                                ' is kept as stored and can be Nothing for rows whose column is
                                ' NULL.
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language1
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 2
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language2, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language2
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 3
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language3, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language3
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 4
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language4, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language4
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 5
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language5, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language5
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 6
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language6, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language6
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 7
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language7, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language7
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 8
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language8, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language8
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 9
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language9, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language9
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 10
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language10, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language10
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 11
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language11, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language11
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 12
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language12, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language12
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 13
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language13, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language13
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 14
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language14, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language14
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 15
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language15, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language15
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 16
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language16, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language16
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 17
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language17, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language17
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 18
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language18, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language18
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 19
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language19, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language19
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 20
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language20, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language20
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 21
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language21, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language21
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 22
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language22, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language22
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 23
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language23, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language23
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 24
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language24, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language24
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 25
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language25, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language25
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                        Case 26
                            Dim transList = db.ForeignLanguages.Select(Function(x) New With {x.EnglishText, x.Language26, x.ScreenID}).ToList
                            For Each tran In transList
                                Dim translation As New EnglishForeignTranslation
                                translation.EnglishText = UCase(tran.EnglishText)
                                translation.ForeignText = tran.Language26
                                translation.ScreenID = tran.ScreenID
                                translationsRef.Transations.Add(translation)
                            Next
                    End Select
                    ' The reference is added even when no case matched, so the result has exactly
                    ' one entry per input ID, repeated IDs included.
                    translationsList.Add(translationsRef)
                Next
                ' Returning inside Using still disposes the context, and the list is already fully
                ' built at that point.
                Return translationsList
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Reports whether any row on the given screen has the given English text, compared in upper
    ''' case. A Nothing text returns True, so a caller treats it as already present. An exception
    ''' returns False.
    ''' </summary>
    Public Shared Async Function TranslationExists(screenID As Enums.eScreenID, englishText As String) As Task(Of Boolean)
        Dim sqlTrace As String = String.Empty
        Try
            If englishText Is Nothing Then Return True
            Using conn As New SqlConnection(ConnectionString.ConnString(False))
                Dim iRow As Integer = 0
                ' Quotes are doubled for the SQL literal, and both sides are upper-cased, so
                ' "Save" matches a stored "SAVE" or "save". CStr of the screen enum gives its
                ' number.
                Dim sql As String = "Select Top 1 ForeignLanguageId From ForeignLanguages Where Upper(EnglishText) ='" & englishText.Replace("'", "''").ToUpper & "' And ScreenID = " & CStr(screenID)
                conn.Open()
                Using cmd As New SqlCommand(sql, conn)
                    Dim rdr As SqlDataReader = Await cmd.ExecuteReaderAsync()
                    While rdr.Read
                        ' HasRows is True inside the loop, and CBool(True) stored in an Integer
                        ' becomes -1. Reading any row therefore leaves iRow non-zero and the
                        ' method returns True. With no rows the loop never runs and iRow stays 0.
                        iRow = CBool(rdr.HasRows)
                    End While
                    rdr.Close()
                End Using
                Return iRow <> 0
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "TranslationExists")
            ErrorLog.WriteErrorLogSql(ex, sqlTrace, "TranslationExists")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Translates one English phrase for a screen into the default language. It falls back to the
    ''' English input when the default is English (0), the text is blank, no translation is stored,
    ''' or an error occurs. When no row exists, the phrase is added through InsertMissingTranslation
    ''' so a row exists for it afterwards. Example: with default language 2 and input "Total:", it
    ''' searches for Upper(EnglishText) = 'TOTAL' and reads Language2. A stored "Summe" comes back
    ''' as "Summe:", while an empty value returns "Total:".
    ''' </summary>
    Public Shared Async Function TranStr(screenID As Enums.eScreenID, englishText As String) As Task(Of String)
        Try
            Dim langID As Integer = GetDefaultLanguageID()
            ' Language 0 means English, so the phrase is returned before any parsing or database
            ' work.
            If langID = 0 Then Return englishText
            Dim sql As String = String.Empty
            Dim fld As String = String.Empty
            Dim endsWithColon As Boolean = False
            Dim result As String = String.Empty
            ' The trailing colon is noted here so it can be restored on whatever text is finally
            ' returned.
            endsWithColon = (Right(englishText, 1) = ":")
            ' Every colon is removed, not only the last one, so "Time: From:" is looked up as
            ' "Time From"; only a trailing colon is put back at the end. A Nothing input throws on
            ' Replace, and the Catch then returns it unchanged.
            result = englishText.Replace(":", String.Empty)
            result = result.Replace("'", "''")
            ' Blank or whitespace-only text is returned as given, without touching the database.
            If langID = 0 Or Len(Trim(englishText)) = 0 Then Return englishText
            ' fld names the column, so langID 7 gives Language7. The same name is used both in the
            ' SELECT and to read the value back from the reader.
            fld += "Language" & CStr(langID)
            sql = "Select " & fld & " From ForeignLanguages Where Upper(EnglishText) = '" & result.ToUpper & "' And ScreenId=" & screenID
            Using conn As New SqlConnection(ConnectionString.ConnString(False))
                conn.Open()
                Dim cmd As SqlCommand = New SqlCommand(sql, conn)
                Dim rdr As SqlDataReader
                rdr = Await cmd.ExecuteReaderAsync()
                ' HasRows separates a stored row from a missing one. A row whose column is NULL or
                ' empty still counts as present, so it falls back to English without being
                ' inserted again. If several rows match, the last one read wins.
                If rdr.HasRows Then
                    While Await rdr.ReadAsync
                        ' A stored value becomes the result. An empty one is replaced by the
                        ' original englishText, colon included, which the colon check below then
                        ' leaves as it is.
                        result = Common.DbHelpers.StringOrDefault(rdr.Item(fld), englishText)
                        If Len(result) = 0 Then
                            result = englishText
                        End If
                    End While
                Else
                    ' The phrase is registered without its colons, matching the key used for
                    ' lookups, and the original text is returned.
                    Await InsertMissingTranslation(CInt(screenID), englishText.Replace(":", String.Empty))
                    result = englishText
                End If
                cmd.Dispose()
                rdr.Close()
                conn.Close()
                conn.Dispose()
            End Using
            ' The colon is appended only when the result lacks one, so a stored "Summe:" does not
            ' become "Summe::".
            If endsWithColon AndAlso Not Right(result, 1) = ":" Then result = result & ":"
            Return result
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "TranStr")
            Return englishText
        End Try
    End Function
    ''' <summary>
    ''' Returns every English and foreign pair for screen 1 in the current default language. It
    ''' skips rows where either side is NULL or where the foreign text matches '%Null%' under the
    ''' database collation. GetDefaultLanguageID is called three times while the query is built, and
    ''' each call reads the same preference. Example: with default language 4, the query reads
    ''' EnglishText and Language4. Errors return Nothing, not an empty list.
    ''' </summary>
    Public Shared Async Function TranslationsByDefaultLanguageID() As Task(Of IEnumerable(Of TextTranslation))
        Try
            Dim transList As New List(Of TextTranslation)
            Dim sqlTrace As String = "Select EnglishText, Language" & CStr(GetDefaultLanguageID) & " From ForeignLanguages Where (ScreenId = 1) And (EnglishText Is Not Null) And (Language" & CStr(GetDefaultLanguageID) & " Is Not Null) And (EnglishText Is Not Null) And (Language" & CStr(GetDefaultLanguageID) & " Not Like '%Null%')"
            Using conn As New SqlConnection(ConnectionString.ConnString(False))
                Await conn.OpenAsync
                Using cmd As New SqlCommand(sqlTrace, conn)
                    Using rdr As SqlDataReader = Await cmd.ExecuteReaderAsync
                        If rdr IsNot Nothing Then
                            While Await rdr.ReadAsync()
                                ' Columns are read by position, first English and then the foreign
                                ' text, with "" as the fallback passed to StringOrDefault.
                                transList.Add(New TextTranslation With {.EnglishText = Common.DbHelpers.StringOrDefault(rdr.Item(0), ""), .ForeignText = Common.DbHelpers.StringOrDefault(rdr.Item(1), "")})
                            End While
                        End If
                    End Using
                End Using
            End Using
            Return transList
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "TranslationsByDefaultLanguageID")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Fills the LanguageN column of the single row identified by foreignLanguageID. It searches
    ''' every screen for a row with the same English text (upper-case match) whose column is
    ''' non-empty, and copies that value. If no such row exists, it writes the English text itself
    ''' into the column, so the row no longer appears empty to AutoFillTranslations. Errors are only
    ''' logged, so the caller never sees a failure.
    ''' </summary>
    Private Shared Async Function CheckForExistingTranslation(englishText As String, languageID As Integer, foreignLanguageID As Integer) As Task
        Try
            Dim sql As String = String.Empty
            Dim lang As String = "Language"
            lang += languageID.ToString
            ' Top 1 yields at most one source row, and the query doesn't fix which row is chosen
            ' when several qualify. The target row can't qualify when called from
            ' AutoFillTranslations, because that method only passes rows whose column is empty.
            sql = "Select Top 1 EnglishText, " & lang & " From ForeignLanguages Where ((Not " & lang & " Is Null) And (Len(" & lang & ") > 0)) And (Upper(EnglishText) ='" & englishText.Replace("'", "''").ToUpper & "')"
            Using conn As New SqlConnection(ConnectionString.ConnString(False))
                conn.Open()
                Dim cmd As New SqlCommand(sql, conn)
                Dim rdr As SqlDataReader
                rdr = Await cmd.ExecuteReaderAsync()
                If rdr.HasRows Then
                    While Await rdr.ReadAsync
                        ' The NULL check in the WHERE clause means the stored value is a string.
                        ' Its quotes are doubled, so "l'heure" is written as 'l''heure'.
                        sql = "Update ForeignLanguages Set " & lang & " = '" & rdr.Item(lang).Replace("'", "''") & "' Where ForeignLanguageID = " & foreignLanguageID
                        Await mAdo.SqlExecuteAsync(sql)
                    End While
                Else
                    ' No other row carries a translation, so the English text is copied in as the
                    ' value for this language.
                    sql = "Update ForeignLanguages Set " & lang & " = '" & englishText.Replace("'", "''") & "' Where ForeignLanguageID = " & foreignLanguageID
                    Await mAdo.SqlExecuteAsync(sql)
                End If
                cmd.Dispose()
                rdr.Close()
                conn.Close()
                conn.Dispose()
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "CheckForExistingTranslation")
        End Try
    End Function
    ''' <summary>
    ''' Fills every empty Language&lt;languageID&gt; column. Each row whose column is NULL or
    ''' zero-length is passed, with its English text and ID, to CheckForExistingTranslation, which
    ''' copies a translation from another row or writes the English text. Because that method logs
    ''' and swallows its own errors, this returns True unless the query or the reader here fails. A
    ''' NULL EnglishText or ID makes CStr or CInt throw, which ends the loop through the Catch and
    ''' returns False.
    ''' </summary>
    Public Shared Async Function AutoFillTranslations(languageID As Integer) As Task(Of Boolean)
        Try
            Dim sql As String = String.Empty
            Dim lang As String = "Language"
            lang += languageID.ToString
            ' languageID must name an existing LanguageN column, or the query fails and False is
            ' returned.
            sql = "Select * From ForeignLanguages Where " & lang.ToString & " Is Null Or Len(" & lang.ToString & ") = 0"
            Using conn As New SqlConnection(ConnectionString.ConnString(False))
                conn.Open()
                Dim cmd As New SqlCommand(sql, conn)
                Dim rdr As SqlDataReader
                rdr = Await cmd.ExecuteReaderAsync()
                If rdr.HasRows Then
                    ' The reader stays open while each row is handled. CheckForExistingTranslation
                    ' does its lookup on its own connection and runs its updates through mAdo.
                    While Await rdr.ReadAsync
                        Await CheckForExistingTranslation(CStr(rdr("EnglishText")), languageID, CInt(rdr("ForeignLanguageID")))
                    End While
                End If
                cmd.Dispose()
                rdr.Close()
                conn.Close()
                conn.Dispose()
            End Using
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "AutoFillTranslations")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Loads one Languages row, matched on LanguageId rather than the ID column, into a Language
    ''' object. When no row matches, the newly constructed Language is returned with its default
    ''' values rather than Nothing. Nothing comes back only after an exception, for example when a
    ''' NULL ID makes CInt throw. If several rows match, the last one read wins.
    ''' </summary>
    Public Shared Async Function GetLanguageByID(languageID As Integer) As Task(Of Language)
        Try
            Dim sql As String = String.Empty
            Dim lang As New Language
            sql = "Select * From Languages Where LanguageId = " & languageID.ToString
            Using conn As New SqlConnection(ConnectionString.ConnString(False))
                conn.Open()
                Dim cmd As New SqlCommand(sql, conn)
                Dim rdr As SqlDataReader
                rdr = Await cmd.ExecuteReaderAsync()
                While Await rdr.ReadAsync
                    With lang
                        .ID = CInt(rdr("ID"))
                        .LanguageId = Common.DbHelpers.IntOrDefault(rdr("LanguageId"), 0)
                        .LanguageName = Common.DbHelpers.StringOrDefault(rdr("LanguageName"), String.Empty)
                        .CharacterSetId = Common.DbHelpers.IntOrDefault(rdr("CharacterSetId"), 0)
                        .PrintCodePage = Common.DbHelpers.IntOrDefault(rdr("PrintCodePage"), 0)
                        ' IsDefault compares the LanguageId registry value under GeneralSettings
                        ' with this row's LanguageId, through CDbl, so "2" matches 2. Unlike
                        ' GetLanguageList, there is no fallback here: a registry value of "0"
                        ' marks English as default, and a non-numeric value marks nothing.
                        Dim regLangID As String = SettingsHelpers.RegistryHelpers.RegRead("GeneralSettings", "LanguageId")
                        .IsDefault = IsNumeric(regLangID) AndAlso CDbl(regLangID) = .LanguageId
                    End With
                End While
                cmd.Dispose()
                rdr.Close()
                conn.Close()
                conn.Dispose()
            End Using
            Return lang
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetLanguageByID")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns Languages rows sorted by name, leaving out LanguageID 0 (English) unless
    ''' includeEnglish is True. Each row's IsDefault comes from the registry as described below, and
    ''' IsRightToLeft comes from the row itself. Errors return Nothing.
    ''' </summary>
    Public Shared Async Function GetLanguageList(includeEnglish As Boolean) As Task(Of IEnumerable(Of Language))
        Try
            Dim sql As String = String.Empty
            Dim list As New List(Of Language)
            Dim defLang As String = "0"
            If Not includeEnglish Then
                sql &= "Select * From Languages  Where LanguageID <> 0 Order By LanguageName"
            Else
                sql = "Select * From Languages Order By LanguageName"
            End If
            Using conn As New SqlConnection(ConnectionString.ConnString(False))
                conn.Open()
                Dim cmd As New SqlCommand(sql, conn)
                Dim rdr As SqlDataReader
                rdr = Await cmd.ExecuteReaderAsync()
                While Await rdr.ReadAsync
                    Dim xlang As New Language
                    With xlang
                        .ID = Common.DbHelpers.IntOrDefault(rdr("ID"), 0)
                        .CharacterSetId = Common.DbHelpers.IntOrDefault(rdr("CharacterSetID"), 0)
                        .LanguageId = Common.DbHelpers.IntOrDefault(rdr("LanguageID"), 0)
                        ' A NULL name becomes the text "0", not an empty string.
                        .LanguageName = Common.DbHelpers.StringOrDefault(rdr("LanguageName"), CStr(0))
                        .PrintCodePage = Common.DbHelpers.IntOrDefault(rdr("PrintCodePage"), 0)
                        ' The registry value is read again for every row. A non-numeric value or
                        ' "0" is treated as 1, so English is never flagged as default in this
                        ' list. For example, "0" flags language 1, while "4" flags language 4
                        ' only. Or evaluates both sides, and the second side is a plain string
                        ' comparison.
                        defLang = SettingsHelpers.RegistryHelpers.RegRead("GeneralSettings", "LanguageId")
                        If Not IsNumeric(defLang) Or defLang = CStr(0) Then defLang = CStr(1)
                        .IsDefault = .LanguageId = CInt(defLang)
                        .IsRightToLeft = Common.DbHelpers.BoolOrDefault(rdr("IsRightToLeft"), False)
                    End With
                    list.Add(xlang)
                End While
                cmd.Dispose()
                rdr.Close()
                conn.Close()
                conn.Dispose()
            End Using
            Return list
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetLanguageList")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Lists every ForeignLanguages row, ordered by English text, as Translation objects for
    ''' languageId. The translated value is read from Language&lt;languageId&gt;. With
    ''' emptyStringsOnly set, only rows whose value is NULL or empty are kept; otherwise all rows
    ''' are returned. A NULL EnglishText, ForeignLanguageId or ScreenID makes CStr or CInt throw,
    ''' and the whole call returns Nothing.
    ''' </summary>
    Public Shared Async Function GetLanguageListByID(languageId As Integer, emptyStringsOnly As Boolean) As Task(Of IEnumerable(Of Translation))
        Try
            Dim sql As String = String.Empty
            Dim list As New List(Of Translation)
            sql = "Select ForeignLanguageId, EnglishText, ScreenID, Language" & languageId.ToString & " From ForeignLanguages Order By EnglishText"
            Using conn As New SqlConnection(ConnectionString.ConnString(False))
                conn.Open()
                Dim cmd As New SqlCommand(sql, conn)
                Dim rdr As SqlDataReader
                rdr = Await cmd.ExecuteReaderAsync()
                While Await rdr.ReadAsync
                    Dim translation As New Translation
                    With translation
                        .EnglishText = CStr(rdr("EnglishText"))
                        .LanguageID = languageId
                        ' The translated value is read by position (the fourth selected column)
                        ' rather than by its built name.
                        .TranslatedText = Common.DbHelpers.StringOrDefault(rdr.Item(3), String.Empty)
                        .TranslationID = CInt(rdr("ForeignLanguageId"))
                        .ScreenID = CInt(rdr("ScreenID"))
                        .ScreenIDText = mSplitString.SplitString(.ScreenID.ToString)
                    End With
                    If emptyStringsOnly Then
                        ' Len of Nothing or "" is 0 in Visual Basic, so both NULL and empty values
                        ' pass this filter.
                        If Len(translation.TranslatedText) = 0 Then
                            list.Add(translation)
                        End If
                    Else
                        list.Add(translation)
                    End If
                End While
                cmd.Dispose()
                rdr.Close()
                conn.Close()
                conn.Dispose()
            End Using
            Return list
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetLanguageListByID")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Ensures a ForeignLanguages row exists for the English text on the given screen. It returns
    ''' True when one already existed or when the insert and copy succeed. Four steps run in order,
    ''' each on a fresh connection. First, an upper-case existence check. Second, an insert of the
    ''' text as given, with a new RowGuid. Third, a read of the highest matching ForeignLanguageId
    ''' on that screen. Fourth, a copy of every non-NULL Language1 to Language26 value from a row
    ''' with the same text into that ID. A Nothing text returns False, and any exception is logged
    ''' and returns False.
    ''' </summary>
    Public Shared Async Function InsertMissingTranslation(screenId As Integer, englishText As String) As Task(Of Boolean)
        Dim conn As SqlConnection = Nothing
        Try
            If englishText Is Nothing Then Return False
            Dim sql As String = String.Empty
            ' The text is passed as a parameter, so its quotes need no doubling. The parameter
            ' value is upper-cased to match Upper(EnglishText).
            sql = "Select Top 1 * From ForeignLanguages Where Upper(EnglishText) = @englishText And ScreenID = " & CStr(screenId)
            conn = New SqlConnection(ConnectionString.ConnString(False))
            conn.Open()
            Dim cmd As New SqlCommand(sql, conn)
            cmd.Parameters.AddWithValue("@englishText", englishText.ToUpper)
            Dim rdr As SqlDataReader = Await cmd.ExecuteReaderAsync
            ' HasRows is copied to a local before the reader and connection are closed, and that
            ' value alone decides whether the insert happens.
            Dim rowsFound As Boolean = rdr.HasRows
            cmd.Dispose()
            rdr.Close()
            conn.Close()
            conn.Dispose()
            If rowsFound Then Return True
            ' The inserted text keeps its original casing, and only the comparisons upper-case it.
            ' NewId() gives RowGuid a fresh GUID.
            sql = "Insert Into ForeignLanguages (EnglishText, ScreenID, RowGuid) Values (@englishText, " & CStr(screenId) & ", NewId())"
            conn = New SqlConnection(ConnectionString.ConnString(False))
            conn.Open()
            cmd = New SqlCommand(sql, conn)
            cmd.Parameters.AddWithValue("@englishText", englishText)
            Await cmd.ExecuteNonQueryAsync()
            cmd.Dispose()
            conn.Close()
            conn.Dispose()
            Dim foreignLanguageID As Integer = 0
            ' Descending order picks the highest ID among rows on this screen with the same text.
            ' If nothing is read, foreignLanguageID stays 0.
            sql = "Select Top 1 ForeignLanguageId From ForeignLanguages Where Upper(EnglishText) = @englishText And ScreenID = " & CStr(screenId) & " Order By ForeignLanguageID Desc"
            conn = New SqlConnection(ConnectionString.ConnString(False))
            conn.Open()
            cmd = New SqlCommand(sql, conn)
            cmd.Parameters.AddWithValue("@englishText", englishText.ToUpper)
            rdr = Await cmd.ExecuteReaderAsync()
            While Await rdr.ReadAsync
                foreignLanguageID = CInt(rdr("ForeignLanguageId"))
            End While
            cmd.Dispose()
            rdr.Close()
            conn.Close()
            conn.Dispose()
            ' There is no ScreenID filter, so values entered for this phrase on another screen can
            ' carry over. Top 1 without Order By leaves the choice of source row to the database.
            sql = "Select Top 1 * From ForeignLanguages Where Upper(EnglishText) = @englishText"
            conn = New SqlConnection(ConnectionString.ConnString(False))
            conn.Open()
            cmd = New SqlCommand(sql, conn)
            cmd.Parameters.AddWithValue("@englishText", englishText.ToUpper)
            rdr = Await cmd.ExecuteReaderAsync
            While Await rdr.ReadAsync
                ' The loop covers exactly the 26 language columns. Each non-NULL value is written
                ' as an N'' literal with its quotes doubled, one UPDATE per column through mAdo.
                For i As Integer = 1 To 26
                    If Not Common.DbHelpers.IsDBNullStd(rdr("Language" & CStr(i))) Then
                        sql = "Update ForeignLanguages Set Language" & CStr(i) & " = N'" & CStr(rdr("Language" & CStr(i))).Replace("'", "''") & "' Where ForeignLanguageId = " & CStr(foreignLanguageID)
                        Await mAdo.SqlExecuteAsync(sql)
                    End If
                Next
            End While
            cmd.Dispose()
            rdr.Close()
            conn.Close()
            conn.Dispose()
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "InsertMissingTranslation")
            Return False
        Finally
            ' The last connection is disposed again here, which also covers an exception thrown
            ' after it was opened but before its explicit Dispose.
            If conn IsNot Nothing Then conn.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Returns 0 for English followed by each distinct LanguageID found in Users. The 0 is added
    ''' first, so English is present even when Users is empty, and it appears twice if some user has
    ''' language 0. The order of the distinct IDs is whatever the database returns. A NULL
    ''' LanguageID makes CInt throw, and the method returns Nothing.
    ''' </summary>
    Public Shared Async Function LanguagesInUse() As Task(Of IEnumerable(Of Integer))
        Try
            Dim sql As String = String.Empty
            Dim list As New List(Of Integer)
            sql = "Select Distinct LanguageID From Users"
            list.Add(0)
            Using conn As New SqlConnection(ConnectionString.ConnString(False))
                conn.Open()
                Dim cmd As New SqlCommand(sql, conn)
                Dim rdr As SqlDataReader = Await cmd.ExecuteReaderAsync()
                While Await rdr.ReadAsync
                    list.Add(CInt(rdr("LanguageId")))
                End While
                cmd.Dispose()
                rdr.Close()
                conn.Close()
                conn.Dispose()
            End Using
            Return list
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "LanguagesInUse")
            Return Nothing
        End Try
    End Function
End Class
