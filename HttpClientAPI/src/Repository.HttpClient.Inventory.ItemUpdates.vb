Imports System.IO
Imports System.Net.Http
Imports System.Text
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository
	''' <summary>
	''' Check if an inventory item has been added or updated in quickbooks online
	''' </summary>
	''' <param name="id">Inventory id of item to check</param>
	Public Async Function InventoryReceivedQuickBooksEntryExists(id As String) As Task(Of Boolean)

		Try

			Dim parameters = String.Format("id={0}", id)

			Dim responseMessage As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/" & GetAsyncMethodName() & "?" & parameters)

			' A non-success status throws here, so it is logged and passed on to the caller
			' without reading the body.
			responseMessage.EnsureSuccessStatusCode()

			' The readers are disposed in reverse order when the block exits, including on the
			' Return inside it.
			Using responseStream As Stream = Await responseMessage.Content _
			.ReadAsStreamAsync,
			 jsonStream As New StreamReader(responseStream),
			 jsonTextReader As New JsonTextReader(jsonStream)

				Return serializer.Deserialize(Of Boolean)(jsonTextReader)

			End Using
		Catch ex As Exception
			' Every exception ends here, including network errors and bad JSON, and is logged
			' before it reaches the caller.
			WriteErrorLog(ex)

			' A failed request is passed on, so it is not taken for an entry that does not exist.
			Throw
		End Try

	End Function

	''' <summary>
	''' Check if quick books reference to inventory item exists and get amigo item id
	''' </summary>
	''' <param name="id">quick books id</param>
	Public Async Function InventoryItemQuickBooksEntryExistsGetId(id As String) As Task(Of Integer)

		Try

			Dim parameters = String.Format("id={0}", id)

			Dim responseMessage As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/" & GetAsyncMethodName() & "?" & parameters)

			responseMessage.EnsureSuccessStatusCode()

			Using responseStream As Stream = Await responseMessage.Content _
			.ReadAsStreamAsync,
			 jsonStream As New StreamReader(responseStream),
			 jsonTextReader As New JsonTextReader(jsonStream)

				Return serializer.Deserialize(Of Integer)(jsonTextReader)

			End Using
		Catch ex As Exception
			WriteErrorLog(ex)

			' Nothing returns 0 here, so callers cannot tell a failure from an id of 0.
			Return Nothing
		End Try

	End Function

	''' <summary>
	''' Posts the item as JSON and returns the integer read from the response body, or 0 if anything
	''' fails.
	''' </summary>
	Public Async Function UpdateInventoryItem(inventoryItem As Inventory) As Task(Of Integer)

		Try

			Dim json As String = JsonConvert.SerializeObject(inventoryItem)
			Dim stringContent As New StringContent(json, Encoding.UTF8, "application/json")

			Dim responseMessage As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "inventory/" & GetAsyncMethodName(), stringContent)

			responseMessage.EnsureSuccessStatusCode()

			Using responseStream As Stream = Await responseMessage.Content _
			.ReadAsStreamAsync,
			 jsonStream As New StreamReader(responseStream),
			 jsonTextReader As New JsonTextReader(jsonStream)

				Return serializer.Deserialize(Of Integer)(jsonTextReader)

			End Using
		Catch ex As Exception
			WriteErrorLog(ex)

			Return Nothing
		End Try

	End Function

	''' <summary>
	''' Posts the category as JSON and returns the integer from the response, or 0 on any failure.
	''' </summary>
	Public Async Function UpdateInventoryCategory(inventoryCategory As InventoryCategory) As Task(Of Integer)

		Try

			Dim json As String = JsonConvert.SerializeObject(inventoryCategory)
			Dim stringContent As New StringContent(json, Encoding.UTF8, "application/json")

			Dim responseMessage As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "inventory/" & GetAsyncMethodName(), stringContent)

			responseMessage.EnsureSuccessStatusCode()

			Using responseStream As Stream = Await responseMessage.Content _
			.ReadAsStreamAsync,
			 jsonStream As New StreamReader(responseStream),
			 jsonTextReader As New JsonTextReader(jsonStream)

				Return serializer.Deserialize(Of Integer)(jsonTextReader)

			End Using
		Catch ex As Exception
			WriteErrorLog(ex)

			Return Nothing
		End Try

	End Function

	''' <summary>
	''' Posts the supplier as JSON and returns the integer from the response, or 0 on any failure.
	''' </summary>
	Public Async Function UpdateInventorySupplier(inventorySupplier As Supplier) As Task(Of Integer)

		Try

			Dim json As String = JsonConvert.SerializeObject(inventorySupplier)
			Dim stringContent As New StringContent(json, Encoding.UTF8, "application/json")

			Dim responseMessage As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "inventory/" & GetAsyncMethodName(), stringContent)

			responseMessage.EnsureSuccessStatusCode()

			Using responseStream As Stream = Await responseMessage.Content _
			.ReadAsStreamAsync,
			 jsonStream As New StreamReader(responseStream),
			 jsonTextReader As New JsonTextReader(jsonStream)

				Return serializer.Deserialize(Of Integer)(jsonTextReader)

			End Using
		Catch ex As Exception
			WriteErrorLog(ex)

			Return Nothing
		End Try

	End Function

End Class
