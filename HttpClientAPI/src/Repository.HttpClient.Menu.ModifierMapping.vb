' Four async wrappers fetch menu data from the web API's "menu/" route and deserialize each JSON
' reply with the shared Newtonsoft serializer. Each one builds its URL from BaseAddress, a route
' segment returned by GetAsyncMethodName for the method's own name, and an optional query string.
' It then sends a GET request and streams the body through a JsonTextReader. HttpClient,
' BaseAddress and serializer are members that all four methods share across the partial Repository
' class. Any failure is logged and returned as an empty list.
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository
    ''' <summary>
    ''' Fetches the modifier list, filtered by the three query values. Concatenating a Boolean with
    ''' &amp; gives "True" or "False", so the defaults produce
    ''' "skipBuiltInImages=False&amp;isBackOffice=False&amp;optionalGroupId=0".
    ''' </summary>
    Public Async Function RegularMenuModifiers(Optional skipBuiltInImages As Boolean = False, Optional isBackOffice As Boolean = False, Optional optionalGroupId As Integer = 0) As Task(Of IEnumerable(Of _Optional))
        Try
            Dim args As String = "skipBuiltInImages=" & skipBuiltInImages
            args &= "&isBackOffice=" & isBackOffice
            args &= "&optionalGroupId=" & optionalGroupId
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName("RegularMenuModifiers") & "?" & args)
            ' A non-success status throws here, so the Catch block handles HTTP errors the same
            ' way as network or parse errors.
            response.EnsureSuccessStatusCode()
            ' The Using blocks dispose the reader chain in reverse order once the deserialized
            ' result has been returned.
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(stream)
                    Using json = New JsonTextReader(reader)
                        ' If the body is the JSON literal null, this returns Nothing rather than
                        ' an empty list.
                        Return serializer.Deserialize(Of IEnumerable(Of _Optional))(json)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "RegularMenuModifiers", "C:\Users\developer\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Menu.vb", 739)
            ' Returning an empty list means callers cannot tell a failed request from a genuinely
            ' empty result.
            Return New List(Of _Optional)
        End Try
    End Function

    ''' <summary>
    ''' Fetches menu categories for a dropdown. The two flags are passed through as "True" or
    ''' "False" query values.
    ''' </summary>
    Public Async Function MenuCategoriesDropDown(isBarMenu As Boolean, isDefault As Boolean) As Task(Of IEnumerable(Of MenuCategory))
        Try
            Dim args As String = "isBarMenu=" & isBarMenu
            args &= "&isDefault=" & isDefault
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName("MenuCategoriesDropDown") & "?" & args)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(stream)
                    Using json = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of MenuCategory))(json)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "MenuCategoriesDropDown", "C:\Users\developer\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Menu.vb", 761)
            Return New List(Of MenuCategory)
        End Try
    End Function

    ''' <summary>
    ''' Takes no parameters, so the URL has no query string and no "?".
    ''' </summary>
    Public Async Function RevenueCenters() As Task(Of IEnumerable(Of RevenueCenter))
        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName("RevenueCenters"))
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(stream)
                    Using json = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of RevenueCenter))(json)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "RevenueCenters", "C:\Users\developer\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Menu.vb", 780)
            Return New List(Of RevenueCenter)
        End Try
    End Function

    ''' <summary>
    ''' Fetches the modifier assignments for one regular menu item. The item id is sent as its plain
    ''' decimal text, so a negative id is sent with its leading minus sign.
    ''' </summary>
    Public Async Function RegularMenuModifierMappingBackOffice(regularItemId As Integer) As Task(Of IEnumerable(Of MenuOptionalAssignment))
        Try
            Dim args As String = "regularItemId=" & regularItemId
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName("RegularMenuModifierMappingBackOffice") & "?" & args)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(stream)
                    Using json = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of MenuOptionalAssignment))(json)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "RegularMenuModifierMappingBackOffice", "C:\Users\developer\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Menu.vb", 800)
            Return New List(Of MenuOptionalAssignment)
        End Try
    End Function

End Class
