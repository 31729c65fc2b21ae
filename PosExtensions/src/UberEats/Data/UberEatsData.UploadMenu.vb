' Builds a snapshot of the store's menu and tax data, serializes it to JSON, gzips it and sends it
' with an HTTP PUT to a remote upload endpoint. UberEatsUploadMenu loads the store id and the
' integration settings, pulls the menu tables into a UberEatsMenuInfo, stamps every row with the
' POS store id, and only then serializes. CompressString does the gzip step. The server's response
' body is returned as a string, and any exception is logged.
Imports System.IO
Imports System.Net.Http
Imports System.Text
Imports System.Data.Entity
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions.Utilities
Imports System.IO.Compression
Imports System.Text.Json
Imports Newtonsoft.Json

Namespace UberEats.Data
Partial Public Class UberEatsData


    ''' <summary>
    ''' Encodes the text as UTF-8 and gzips it in memory; on any exception it logs and returns
    ''' Nothing.
    ''' </summary>
    Private Shared Function CompressString(ByVal str As String) As Byte()
        Try
            Dim stringBytes As Byte() = Encoding.UTF8.GetBytes(str)
            Using sourceStream = New MemoryStream(stringBytes)
                Using destinationStream = New MemoryStream()
                    Using compressionStream = New GZipStream(destinationStream, CompressionMode.Compress)
                        sourceStream.CopyTo(compressionStream)
                    End Using
                    ' The GZipStream must be disposed before ToArray so the gzip trailer is
                    ' flushed into destinationStream; MemoryStream.ToArray still works after the
                    ' stream is closed.
                    Return destinationStream.ToArray()
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Async Function UberEatsUploadMenu() As Task(Of String)
        Try
            Using db As New AppDBContext
                Dim storeId = Await MiscUtilities.GetString("StoreId", "")
                ' If this returns Nothing, the property reads below throw, the outer Catch logs
                ' it, and the function falls through to return Nothing.
                Dim settings = Await GetUberEatsSettings()

                Dim menuInfo As New UberEatsMenuInfo With {
                    .UberEatsStoreId = settings.UberEatsStoreId,
                    .ClientId = settings.UberEatsClientId,
                    .ClientSecret = settings.UberEatsClientSecret,
                    .PosStoreId = storeId
                }

                menuInfo.VatTax = Await MiscUtilities.GetBool("VatTax", False)

                ' Categories and the three menu item tables are filtered to Visibility 2 with
                ' Availability 0 or 2; every other table is sent in full.
                menuInfo.MenuCategories = Await db.MenuCategories.Where(Function(x) x.Visibility = 2 AndAlso (x.Availability = 0 Or x.Availability = 2)).ToListAsync
                menuInfo.RegularMenuItems = Await db.RegularMenuItems.Where(Function(x) x.Visibility = 2 AndAlso (x.Availability = 0 Or x.Availability = 2)).ToListAsync
                menuInfo.OptionalGroups = Await db.OptionalGroups.ToListAsync
                menuInfo.Optionals = Await db.Optionals.ToListAsync
                menuInfo.OptionalLevels = Await db.OptionalLevels.ToListAsync
                menuInfo.MenuOptionalAssignments = Await db.MenuOptionalAssignments.ToListAsync
                menuInfo.BarMenuItems = Await db.BarMenuItems.Where(Function(x) x.Visibility = 2 AndAlso (x.Availability = 0 Or x.Availability = 2)).ToListAsync
                menuInfo.BarOptionals = Await db.BarModifiers.ToListAsync
                menuInfo.BarPrepItems = Await db.BarPrepItems.ToListAsync
                menuInfo.Taxes = Await db.Taxes.ToListAsync

                ' Setting StoreId on every loaded row makes each serialized record carry the POS
                ' store id. SaveChanges is never called on db here, so these edits stay in memory
                ' and are not written to the database.
                For Each category In menuInfo.MenuCategories
                    category.StoreId = storeId
                Next

                For Each regularMenuItem In menuInfo.RegularMenuItems
                    regularMenuItem.StoreId = storeId
                Next

                For Each optionalGroup In menuInfo.OptionalGroups
                    optionalGroup.StoreId = storeId
                Next

                For Each [optional] In menuInfo.Optionals
                    [optional].StoreId = storeId
                Next

                For Each optionalLevel In menuInfo.OptionalLevels
                    optionalLevel.StoreId = storeId
                Next

                For Each assignment In menuInfo.MenuOptionalAssignments
                    assignment.StoreId = storeId
                Next

                For Each barMenuItem In menuInfo.BarMenuItems
                    barMenuItem.StoreId = storeId
                Next

                For Each barOptional In menuInfo.BarOptionals
                    barOptional.StoreId = storeId
                Next

                For Each barPrepItem In menuInfo.BarPrepItems
                    barPrepItem.StoreId = storeId
                Next

                For Each tax In menuInfo.Taxes
                    tax.StoreId = storeId
                Next


                ' The payload is serialized with Newtonsoft.Json, not System.Text.Json.
                Dim compressed = CompressString(JsonConvert.SerializeObject(menuInfo))

                Using client As New HttpClient()
                    Using byteContent As New ByteArrayContent(compressed)
                        ' Content-Encoding gzip tells the receiver that the body is the compressed
                        ' JSON produced above, not plain JSON.
                        byteContent.Headers.Add("Content-Encoding", "gzip")
                        byteContent.Headers.Add("Content-Type", "application/json")
                        Dim uri As New Uri($"https://ubereatsapi.solririx.com/api/pos/uploadmenu/")
                        Dim result = Await client.PutAsync(uri, byteContent)
                        ' The response body is returned whatever the HTTP status code is; only a
                        ' thrown exception leads to the Catch.
                        Dim resultString = Await result.Content.ReadAsStringAsync()
                        Return resultString
                    End Using
                End Using

            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


End Class
End Namespace
