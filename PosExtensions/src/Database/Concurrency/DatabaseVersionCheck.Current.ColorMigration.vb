' Runs the database update steps for the version check. Each async step issues SQL through mAdo,
' or through a direct SqlClient connection, and catches any exception into WriteErrorLog, so a
' failing step never throws to its caller. The steps rename receipt template tokens, convert saved
' named colors to hex, add settings types 58 and 59 with the Android login image settings, and add
' a LocationName column to CustomerDetails.
Imports System.Drawing
Imports PosExtensions.Database.Updates
Imports SettingsHelpers

Namespace Database.Concurrency


	''' <summary> Add new database updates here. </summary>
	Partial Public Class DatabaseVersionCheck


		Private Async Function UpdateCustomerAddressReceiptTokens() As Task
			Try
				' The replaced tokens no longer match once renamed, so rerunning these updates
				' changes nothing. The trailing " />" keeps the first update from touching
				' CustomerAddress2.
				Await mAdo.SqlExecuteAsync("Update ReceiptTemplates Set Template = Replace(template, '<CustomerAddress />', '<CustomerStreet />')")
				Await mAdo.SqlExecuteAsync("Update ReceiptTemplates Set Template = Replace(template, '<CustomerAddress2 />', '<CustomerStreet2 />')")
				Await mAdo.SqlExecuteAsync("Update ReceiptTemplates Set Template = Replace(template, '<CustomerPhoneNumber />', '<CustomerPhone />')")

			Catch ex As Exception
				WriteErrorLog(ex)
			End Try
		End Function

		Public Async Function DropConstraintByName(tableName As String, constraintName As String) As Task

			Try

				' Errors such as a missing constraint are logged, and the method still completes
				' normally.
				Await mAdo.SqlExecuteAsync("Alter Table " & tableName & " Drop Constraint " & constraintName)

			Catch ex As Exception
				WriteErrorLog(ex)
			End Try
		End Function

		Private Async Function MigrateNamedColorsToHex() As Task
			Try

				Dim savedColors As String() = {"AppThemeDark", "AppThemeLight", "TitleBarForeground", "BackspaceButton", "BusinessName", "CancelButton", "ContinueButton", "NewOrderBackground", "NewOrderButtons", "OrderEntryScreenFunctions", "OrderEntryScreenSettleButtons", "OrderEntryScreenSubmitButton", "TransactionBackground", "TransactionButtons"}

				For Each savedColor In savedColors
					Dim colorString = Await Utilities.MiscUtilities.GetString(savedColor, "")
					' Values that already start with "#", and strings that IsColorNotAsync
					' rejects, are left unchanged.
					If Not colorString.StartsWith("#") AndAlso Utilities.MiscUtilities.IsColorNotAsync(colorString) Then
						Dim clr As Color
						clr = Color.FromName(colorString)
						' Formats as #AARRGGBB. For example, "Red" gives A=255, R=255, G=0, B=0,
						' which becomes "#FFFF0000".
						Dim hex = $"#{clr.A:X2}{clr.R:X2}{clr.G:X2}{clr.B:X2}"
						Await SaveString(savedColor, hex)
					End If
				Next

			Catch ex As Exception
				WriteErrorLog(ex)
			End Try
		End Function

		Private Async Function AddTableManagementSettingsType() As Task

			Try
				' Id 58 serves as both the type id and its own parent category.
				Await mAdo.SqlExecuteAsync("Insert Into LocationSettingsTypes(LocationSettingsTypeId, SettingTypeDesc, ParentCategoryId, IsSynced) " &
				                           " Values(58, 'Table Management', 58, 0)")

			Catch ex As Exception
				WriteErrorLog(ex)
			End Try
		End Function

		Private Async Function AddAndroidLoginImageSetting() As Task

			Try
				Dim sql = "Insert Into LocationSettingsTypes(LocationSettingsTypeId, SettingTypeDesc, ParentCategoryId, IsSynced) "
				sql &= "Values(59, 'Android Apps', 59, 0)"
				Await mAdo.SqlExecuteAsync(sql)

				Dim androidLoginImage = ExtractResource("PosExtensions.welsanexLogoAndroid.png")
				sql = "Insert Into Images(ImageCategoryId,Image,ImageName,IsSynced) "
				sql &= "Values(0, @Image,'Android App Login Screen Image', 0)"
				' The image bytes go in as a parameter on a separate connection, so the row is
				' committed before NewImageId is awaited.
				Using cn As New SqlClient.SqlConnection(ConnString(False))
					cn.Open()
					Using cm As New SqlClient.SqlCommand(sql, cn)
						cm.Parameters.AddWithValue("@Image", androidLoginImage)
						Await cm.ExecuteNonQueryAsync
					End Using
					cn.Close()
				End Using
				Dim imageId = Await NewImageId()

				' The id returned by NewImageId becomes this setting's numeric value.
				sql = "Insert Into LocationSettingsNumeric (SettingKey,LocationSettingsTypeId,SettingValue,Description,HelpID, RowGuid, IsSynced, StoreId) " &
				    "Values ('AndroidLoginScreenImage',59," & imageId & ",'Specify a PNG image to display on the Android app login screen.',0, NewId(),0,'')"
				Await mAdo.SqlExecuteAsync(sql)

				' Stretching starts enabled (1).
				sql = "Insert Into LocationSettingsBoolean (SettingKey,LocationSettingsTypeId,SettingValue,Description,HelpID, RowGuid, IsSynced, StoreId) " &
				    "Values ('AndroidLoginScreenImageStretch',59,1,'Specify whether to uniformly stretch the image to fill the left side of the login screen. Set to No to maintain the original image size.',0, NewId(),0,'')"
				Await mAdo.SqlExecuteAsync(sql)

			Catch ex As Exception
				WriteErrorLog(ex)
			End Try
		End Function

		Private Async Function AddCustomerDetailsLocationNameField() As Task

			Try
				Await AddNVarCharField("CustomerDetails", "LocationName", 25)
				' Left(Street,25) keeps each copied value within the new 25-character column.
				Await mAdo.SqlExecuteAsync("Update CustomerDetails Set LocationName = Left(Street,25)")

			Catch ex As Exception
				WriteErrorLog(ex)
			End Try
		End Function

	End Class

End Namespace
