' Masks search terms in text without regard to case, and loads, saves and deletes the filter rows,
' using a new database context for each call. ApplyWordFilter is handed its filter list, for
' example the result of GetWordFilters. It applies the filters in list order, so later filters see
' earlier replacements. Any failure is logged and turned into a fallback: the original text,
' Nothing, 0 or False.
Imports System.Data.Entity
Imports System.Text.RegularExpressions
Imports SettingsHelpers
Imports LormeTia
Public Class WordFilters

    Public Shared Function ApplyWordFilter(dirtyText As String, wordFiltersList As List(Of WordFilter)) As String
        Try
            Dim filteredText As String = dirtyText

            If filteredText Is Nothing Then
                Return String.Empty
            End If

            ' Filters with empty search text are skipped, since an empty pattern would match
            ' between every character.
            Using _Scope As IEnumerator(Of WordFilter) = wordFiltersList.Where(Function(x) x.SearchText IsNot Nothing AndAlso x.SearchText.Length > 0).GetEnumerator
                While _Scope.MoveNext
                    With _Scope.Current
                        ' A blank replacement becomes "XXX", and this is written back onto the
                        ' caller's WordFilter object.
                        If .ReplaceText Is Nothing OrElse .ReplaceText = String.Empty Then .ReplaceText = "XXX"
                        If filteredText.ToLower.Contains(.SearchText.ToLower) Then
                            ' The search text is escaped and "$" is doubled, so both match and
                            ' insert literally. For example, "Damn damn" with the filter "damn"
                            ' becomes "XXX XXX".
                            filteredText = Regex.Replace(filteredText, Regex.Escape(.SearchText), .ReplaceText.Replace("$", "$$"), RegexOptions.IgnoreCase)
                        End If
                    End With
                End While
            End Using

            Return filteredText

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "ApplyWordFilter")
            Return dirtyText
        End Try

    End Function


    Public Shared Async Function GetWordFilters() As Task(Of IEnumerable(Of WordFilter))
        Try
            Using _DBContext As New AppDBContext
                Return Await _DBContext.WordFilters.ToListAsync
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetWordFilters")
            Return Nothing
        End Try
    End Function

    Public Shared Async Function SaveWordFilter(wordFilter As WordFilter) As Task(Of Integer)

        Try
            Using _DBContext As New AppDBContext
                ' An Id of 0 marks a new row to insert. Any other Id marks the whole entity as
                ' modified, so every column is updated.
                If wordFilter.Id = 0 Then
                    _DBContext.WordFilters.Add(wordFilter)
                Else
                    _DBContext.Entry(wordFilter).State = EntityState.Modified
                End If
                Await _DBContext.SaveChangesAsync
                Return wordFilter.Id
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "SaveWordFilter")
            Return 0
        End Try

    End Function

    Public Shared Async Function DeleteWordFilter(wordFilter As WordFilter) As Task(Of Boolean)
        Try
            Using _DBContext As New AppDBContext
                ' The filter comes from elsewhere, so it is attached first so that Remove can
                ' track it for deletion.
                _DBContext.WordFilters.Attach(wordFilter)
                _DBContext.WordFilters.Remove(wordFilter)
                Await _DBContext.SaveChangesAsync
                Return True
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DeleteWordFilter")
            Return False
        End Try
    End Function

End Class
