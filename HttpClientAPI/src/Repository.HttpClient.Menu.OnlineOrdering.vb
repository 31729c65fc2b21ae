' Calls a remote web API over HTTP for menu and online-ordering work: it lists item names in a
' category, saves a menu item, cancels a bar tab and uploads item images. Each method builds a
' query string or JSON body, sends a GET or POST to BaseAddress plus a route, requires a success
' status, and then streams the JSON reply through the shared serializer into its return type. Any
' exception is logged through ErrorLog and replaced by a default result, so to callers a failure
' looks like an empty list, zero or False. The methods share the class's HttpClient, BaseAddress
' and serializer, and they need no call order.
Imports System.IO
Imports LormeTia
Imports System.Net.Http
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository
#Region "ASYNC AWAIT Methods WITHOUT RESPONSE MESSAGE"
	'ASYNC AWAIT 
	Public Async Function MenuItemsInCategoryByName(menuItemId as integer, menuCategoryId as integer) as Task(Of IEnumerable(Of string))

		Try
			' Integers need no URL escaping, so the query is joined directly. For example, item 5
			' in category 2 gives "menuItemId=5&menuCategoryId=2".
			Dim content As String = "menuItemId=" & menuItemId
			content += "&menuCategoryId=" & menuCategoryId

			' The route segment comes from GetAsyncMethodName, so the server's action name is
			' whatever that helper returns for this key.
			Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "menu/" + GetAsyncMethodName("MenuItemsInCategoryByName") + "?" + content)
				' A non-success status throws here, which skips deserialization and goes to the
				' Catch.
				response.EnsureSuccessStatusCode()

				' The body is deserialized straight from the stream, so the whole JSON text is
				' never held as one string.
				Using responseStream As Stream = Await response.Content.ReadAsStreamAsync()
					Using streamReader As New StreamReader(responseStream)
						Using jsonReader As New JsonTextReader(streamReader)
							Return serializer.Deserialize(Of IEnumerable(Of string))(jsonReader)
						End Using
					End Using
				End Using
		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex)
			' Returns an empty list rather than Nothing, so callers can enumerate the result
			' without a null check.
			Return New List(Of string)
		End Try

	End Function

	'ASYNC AWAIT 
	Public Async Function SaveOnlineOrderingMenuItem(regularMenuItem As RegularMenu) As Task(Of Integer)

		Try
			' The whole RegularMenu object becomes the POST body, so the server gets every public
			' property Json.NET serializes.
			Dim js As String = JsonConvert.SerializeObject(regularMenuItem)
			Dim content As StringContent = New StringContent(js, System.Text.Encoding.UTF8, "application/json")

			Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress + "menu/" + GetAsyncMethodName("SaveOnlineOrderingMenuItem"), content)
				response.EnsureSuccessStatusCode()

				Using responseStream As Stream = Await response.Content.ReadAsStreamAsync()
					Using streamReader As New StreamReader(responseStream)
						Using jsonReader As New JsonTextReader(streamReader)
							Return serializer.Deserialize(Of Integer)(jsonReader)
						End Using
					End Using
				End Using
		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex)
			' In a function returning Integer, Nothing becomes 0, so callers get 0 when the save
			' fails.
			Return Nothing
		End Try

	End Function

	'ASYNC AWAIT 
	Public Async Function CancelBarTab(orderId as integer) As Task(Of Boolean)
		Try
			Dim content As String = "orderId=" & orderId

			' Unlike the other methods, this route is fixed text and is not built with
			' GetAsyncMethodName.
			Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "bartabs/CancelBarTab?" + content)

				response.EnsureSuccessStatusCode()

				Using responseStream As Stream = Await response.Content.ReadAsStreamAsync()
					Using streamReader As New StreamReader(responseStream)
						Using jsonReader As New JsonTextReader(streamReader)
							Return serializer.Deserialize(Of Boolean)(jsonReader)
						End Using
					End Using
				End Using
		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex)
			' Nothing converts to False here, so a failed call looks the same as the server
			' refusing the cancel.
			Return Nothing
		End Try
	End Function
#End Region

#Region "For OnlineOrdering"

		Public Async Function SaveMenuItemBitmapImage(itemId as integer,itemType As Enums.eItemTypeId,bitMapImage() as Byte) As Task(Of Integer)
			Try
				' VB names are case-insensitive, so ItemId, ItemType and BitMapImage here are this
				' method's parameters.
				Dim js As String = JsonConvert.SerializeObject(New SaveMenuItemImageDTO() With { .ItemId = ItemId,.ItemType = ItemType,.BitMapImage = BitMapImage})
				Dim content As StringContent = New StringContent(js, System.Text.Encoding.UTF8, "application/json")

			Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress + "menu/" + Repository.GetAsyncMethodName("SaveMenuItemBitmapImage"), content)
					response.EnsureSuccessStatusCode()

					Using responseStream As Stream = Await response.Content.ReadAsStreamAsync()
						Using streamReader As New StreamReader(responseStream)
							Using jsonReader As New JsonTextReader(streamReader)
								Return serializer.Deserialize(Of Integer)(jsonReader)
							End Using
						End Using
					End Using
			Catch ex As Exception
				ErrorLog.WriteErrorLog(ex)
				Return Nothing
			End Try
		End Function
		Public Async Function SaveOnlineOrderingWebImage(itemId as integer, bitmapImage as object) As Task(Of Integer)
			Try
				' Only ItemId and the image are set, and ItemType keeps whatever default the DTO
				' gives it.
				Dim js As String = JsonConvert.SerializeObject(New SaveMenuItemImageDTO() With { .ItemId = ItemId,.BitMapImage = bitmapImage})
				Dim content As StringContent = New StringContent(js, System.Text.Encoding.UTF8, "application/json")

			Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress + "menu/" + Repository.GetAsyncMethodName("SaveOnlineOrderingWebImage"), content)
					response.EnsureSuccessStatusCode()

					Using responseStream As Stream = Await response.Content.ReadAsStreamAsync()
						Using streamReader As New StreamReader(responseStream)
							Using jsonReader As New JsonTextReader(streamReader)
								Return serializer.Deserialize(Of Integer)(jsonReader)
							End Using
						End Using
					End Using
			Catch ex As Exception
				ErrorLog.WriteErrorLog(ex)
				' Returns 0, the same result as other failures.
				Return Nothing
			End Try
		End Function

#End Region
End Class
