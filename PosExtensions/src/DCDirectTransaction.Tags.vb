' Small helpers that produce the fixed or configured XML fragments shared by the request builders
' in the other parts of this class.
Imports SettingsHelpers
Partial Public Class DCDirectTransaction

#Region "Tags"
    ''' <summary>
    ''' Fills the [] placeholder with programVersion; the Catch returns the unfilled template
    ''' without a line break.
    ''' </summary>
    Private Shared Function PosPackageIdTag(ByVal programVersion As String) As String
        Try

            Return ("<POSPackageID>[]</POSPackageID>" & vbCrLf).Replace("[]", programVersion)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "<POSPackageID>[]</POSPackageID>"
        End Try
    End Function

    Private Shared Function SequenceNoTag(ByVal sequenceNo As String) As String
        Try
            Return "<SequenceNo>0010010010</SequenceNo>" & vbCrLf
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Public Shared Function DCDirectBarTabMethod() As String
        Try
            Return "1"
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "0"
        End Try
    End Function


    Public Shared Function DCDirectMemoTag() As String
        Try
            Return "<Memo>WelsanexPOS</Memo>" & vbCrLf
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    Public Shared Function DCDirectMerchantId() As String
        Try
            ' Reads the merchant id from Xamarin.Essentials preferences. An unset key yields an
            ' empty string, which gives an empty MerchantID element.
            Return Xamarin.Essentials.Preferences.Get("DCDirectMerchantId", "")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

#End Region

End Class
