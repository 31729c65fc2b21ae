' Client calls for the login endpoints: one posts credentials as JSON and reads back a login
' status, and the other two fetch the list of login buttons. Each appends a relative path to
' BaseAddress, sends the request through the class's shared HttpClient and streams the JSON body
' into the shared serializer. Any error, including a non-success status, is logged and replaced by
' an empty result, so callers never receive an exception from these calls.
Imports Newtonsoft.Json
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text
Imports System.Threading.Tasks
Imports LormeTia
Imports SettingsHelpers

Partial Public Class Repository

   Public Async Function UserLogin(dto As UserLoginDTO) As Task(Of UserLoginStatus)
      Try
         Dim jsonStr = JsonConvert.SerializeObject(dto)
         Dim content = New StringContent(jsonStr, Encoding.UTF8, "application/json")

         ' The URL is built by plain string concatenation, so BaseAddress must end with a slash to
         ' form a valid address.
         Dim response = Await HttpClient.PostAsync(BaseAddress + "login/UserLogin", content)

         ' Throws on any non-2xx status, which the Catch below turns into the default result.
         response.EnsureSuccessStatusCode()

         Using stream = Await response.Content.ReadAsStreamAsync()
            Using reader = New StreamReader(stream)
               Using jsonReader = New JsonTextReader(reader)
                  ' Deserializing straight from the stream avoids first reading the whole body
                  ' into a string.
                  Return serializer.Deserialize(Of UserLoginStatus)(jsonReader)
               End Using
            End Using
         End Using

      Catch ex As Exception
         SettingsHelpers.ErrorLog.WriteErrorLog(ex)
         ' A freshly constructed status stands for failure, so callers must judge success from its
         ' contents.
         Return New UserLoginStatus
      End Try
   End Function

   Public Async Function LoginMethods() As Task(Of IEnumerable(Of uiLoginButton))
      Try
         Dim response = Await HttpClient.GetAsync(BaseAddress + "login/LoginMethods")

         response.EnsureSuccessStatusCode()

         Using stream = Await response.Content.ReadAsStreamAsync()
            Using reader = New StreamReader(stream)
               Using jsonReader = New JsonTextReader(reader)
                  Return serializer.Deserialize(Of IEnumerable(Of uiLoginButton))(jsonReader)
               End Using
            End Using
         End Using

      Catch ex As Exception
         SettingsHelpers.ErrorLog.WriteErrorLog(ex)
         ' An empty list rather than Nothing lets callers enumerate the result without a null
         ' check.
         Return New List(Of uiLoginButton)
      End Try
   End Function

   Public Async Function GetLoginButtons() As Task(Of IEnumerable(Of uiLoginButton))
      Try
         Dim response = Await HttpClient.GetAsync(BaseAddress + "login/loginmethods")

         response.EnsureSuccessStatusCode()

         Using stream = Await response.Content.ReadAsStreamAsync()
            Using reader = New StreamReader(stream)
               Using jsonReader = New JsonTextReader(reader)
                  Return serializer.Deserialize(Of IEnumerable(Of uiLoginButton))(jsonReader)
               End Using
            End Using
         End Using

      Catch ex As Exception
         SettingsHelpers.ErrorLog.WriteErrorLog(ex)
         Return New List(Of uiLoginButton)
      End Try
   End Function


End Class
