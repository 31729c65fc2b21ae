' Adds image columns to the menu, optional, bar and customer tables, then reshapes the Images
' table. Each column is added only when the existence check reports it missing, so a rerun on an
' already updated database adds nothing. The steps run in a fixed order: add the menu-area
' columns, call TransferImages, alter and drop Images columns, then add the customer columns.
' Every step is awaited in turn inside one Try, so the first exception skips all later steps and
' is only written to the error log.
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck


    ''' <summary>
    ''' Callers must await the returned Task, and it completes normally even when a step failed,
    ''' because the Catch logs the exception instead of rethrowing it.
    ''' </summary>
    Private Async Function AddImageFields() As Task


        Try

            'Adding Image Field...
            If Not Await DatabaseHelpers.ColumnExists("MenuCategories", "VectorImage") Then Await Me.AddNVarCharFieldMax("MenuCategories", "VectorImage")
            ' Vector columns go through the NVarChar helper and bitmap columns through the
            ' VarBinary helper, and this pairing repeats for every table below.
            If Not Await DatabaseHelpers.ColumnExists("MenuCategories", "BitmapImage") Then Await Me.AddVarBinaryColumnMax("MenuCategories", "BitmapImage")

            If Not Await DatabaseHelpers.ColumnExists("RegularMenu", "VectorImage") Then Await Me.AddNVarCharFieldMax("RegularMenu", "VectorImage")
            If Not Await DatabaseHelpers.ColumnExists("RegularMenu", "BitmapImage") Then Await Me.AddVarBinaryColumnMax("RegularMenu", "BitmapImage")
            ' RegularMenu is the only table here that also gets a WebImage column.
            If Not Await DatabaseHelpers.ColumnExists("RegularMenu", "WebImage") Then Await Me.AddVarBinaryColumnMax("RegularMenu", "WebImage")

            If Not Await DatabaseHelpers.ColumnExists("Optionals", "VectorImage") Then Await Me.AddNVarCharFieldMax("Optionals", "VectorImage")
            If Not Await DatabaseHelpers.ColumnExists("Optionals", "BitmapImage") Then Await Me.AddVarBinaryColumnMax("Optionals", "BitmapImage")

            If Not Await DatabaseHelpers.ColumnExists("OptionalLevels", "VectorImage") Then Await Me.AddNVarCharFieldMax("OptionalLevels", "VectorImage")
            If Not Await DatabaseHelpers.ColumnExists("OptionalLevels", "BitmapImage") Then Await Me.AddVarBinaryColumnMax("OptionalLevels", "BitmapImage")

            If Not Await DatabaseHelpers.ColumnExists("BarMenu", "VectorImage") Then Await Me.AddNVarCharFieldMax("BarMenu", "VectorImage")
            If Not Await DatabaseHelpers.ColumnExists("BarMenu", "BitmapImage") Then Await Me.AddVarBinaryColumnMax("BarMenu", "BitmapImage")

            If Not Await DatabaseHelpers.ColumnExists("BarOptionals", "VectorImage") Then Await Me.AddNVarCharFieldMax("BarOptionals", "VectorImage")
            If Not Await DatabaseHelpers.ColumnExists("BarOptionals", "BitmapImage") Then Await Me.AddVarBinaryColumnMax("BarOptionals", "BitmapImage")

            If Not Await DatabaseHelpers.ColumnExists("BarPrep", "VectorImage") Then Await Me.AddNVarCharFieldMax("BarPrep", "VectorImage")
            If Not Await DatabaseHelpers.ColumnExists("BarPrep", "BitmapImage") Then Await Me.AddVarBinaryColumnMax("BarPrep", "BitmapImage")

            ' Runs only after every menu-area column has been ensured, and before the old Images
            ' columns are dropped.
            Await Me.TransferImages()

            'changes Image Columns...

            Await mAdo.SqlExecuteAsync("Alter Table Images Alter Column ImageName NVarChar(50)") 'Sometimes this will fail, but doesnt need to be corrected before going on.
            ' These six drops run one after another, and a failure in any of them skips the
            ' remaining drops and the customer columns.
            Await Me.DropField("Images", "ImageW")
            Await Me.DropField("Images", "ImageH")
            Await Me.DropField("Images", "ImageS")
            Await Me.DropField("Images", "ImageExt")
            Await Me.DropField("Images", "CRC")
            Await Me.DropField("Images", "MaskColor")

            If Not Await DatabaseHelpers.ColumnExists("Customers", "CustomerImage") Then Await Me.AddVarBinaryColumnMax("Customers", "CustomerImage")
            If Not Await DatabaseHelpers.ColumnExists("Customers", "SignatureImage") Then Await Me.AddVarBinaryColumnMax("Customers", "SignatureImage")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try


    End Function


End Class
End Namespace
