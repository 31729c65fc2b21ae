' Wraps the menu-category and bar-menu endpoints of an HTTP service inside the Repository class.
' Each method builds a URL from BaseAddress, "menu/" and the result of GetAsyncMethodName applied
' to its own name. It sends a GET, or a POST with a JSON body, and streams the response through
' the shared serializer field. Every method catches any exception and passes it to ErrorLog. It
' then returns an empty list or 0 instead of throwing, so callers never see exceptions from these
' calls.
Imports LormeTia
Imports Newtonsoft.Json
Imports PosExtensionsStandard.StringExtensions
Imports System.Net.Http
Imports System.Threading.Tasks
Imports SettingsHelpers
Imports System.IO
Imports System.Text

Partial Public Class Repository

    ''' <summary>
    ''' The three flags travel as a query string, and VB renders Booleans as "True" or "False". With
    ''' the defaults, the query is
    ''' "skipBuiltInImages=False&amp;includeAll=False&amp;barMenuOnly=False".
    ''' </summary>
    Public Async Function MenuCategoriesList(Optional skipBuiltInImages As Boolean = False,
                                             Optional includeAll As Boolean = False,
                                             Optional barMenuOnly As Boolean = False) As Task(Of IEnumerable(Of MenuCategory))

        Try


            Dim query As String = "skipBuiltInImages=" & skipBuiltInImages
            query &= "&includeAll=" & includeAll
            query &= "&barMenuOnly=" & barMenuOnly
            ' The path segment comes from this method's own name through NameOf. Renaming the
            ' method therefore changes the input that decides which endpoint is requested.
            Dim response = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName(NameOf(MenuCategoriesList)) & "?" & query).ConfigureAwait(False)
            ' A non-success status throws here, which skips deserialization and goes straight to
            ' the Catch block.
            response.EnsureSuccessStatusCode()

            ' The nested Using blocks read the body as a stream into the JSON reader, without
            ' first building a string, and dispose the readers and stream on exit.
            Using stream = Await response.Content.ReadAsStreamAsync().ConfigureAwait(False)
                Using reader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of MenuCategory))(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On any failure, an empty list lets callers enumerate the result without checking for
            ' Nothing.
            Return New List(Of MenuCategory)
        End Try

    End Function

    ''' <summary>
    ''' Posts the whole category as UTF-8 JSON and reads a single Int32 back from the response body,
    ''' which is expected to be the new record's id.
    ''' </summary>
    Public Async Function InsertMenuCategoryAndReturnId(menuCategory As MenuCategory) As Task(Of Int32)

        Try


            Dim json = JsonConvert.SerializeObject(menuCategory)
            Dim content = New StringContent(json, Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync(BaseAddress & "menu/" & GetAsyncMethodName(NameOf(InsertMenuCategoryAndReturnId)), content).ConfigureAwait(False)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync().ConfigureAwait(False)
                Using reader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Int32)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failure returns 0, so callers cannot tell it apart from a server response of 0.
            Return 0
        End Try

    End Function


    ''' <summary>
    ''' Posts the full category object rather than just a key, and the server's Int32 reply is
    ''' returned unchanged.
    ''' </summary>
    Public Async Function MenuCategoryItemCount(menuCategory As MenuCategory) As Task(Of Int32)

        Try


            Dim json = JsonConvert.SerializeObject(menuCategory)
            Dim content = New StringContent(json, Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync(BaseAddress & "menu/" & GetAsyncMethodName(NameOf(MenuCategoryItemCount)), content).ConfigureAwait(False)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync().ConfigureAwait(False)
                Using reader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Int32)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Uses POST like the insert. The Int32 returned is whatever the server replies, and 0 on any
    ''' failure.
    ''' </summary>
    Public Async Function UpdateMenuCategory(menuCategory As MenuCategory) As Task(Of Int32)

        Try


            Dim json = JsonConvert.SerializeObject(menuCategory)
            Dim content = New StringContent(json, Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync(BaseAddress & "menu/" & GetAsyncMethodName(NameOf(UpdateMenuCategory)), content).ConfigureAwait(False)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync().ConfigureAwait(False)
                Using reader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Int32)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try

    End Function

    Public Async Function BarMenuItems() As Task(Of IEnumerable(Of BarMenu))

        Try


            ' No query string is sent, so the server decides which bar menu entries come back.
            Dim response = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName(NameOf(BarMenuItems))).ConfigureAwait(False)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync().ConfigureAwait(False)
                Using reader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of BarMenu))(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Returns an empty list on failure, the same as MenuCategoriesList.
            Return New List(Of BarMenu)
        End Try

    End Function


End Class
