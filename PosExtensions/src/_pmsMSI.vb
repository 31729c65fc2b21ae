' Builds a room inquiry message as one string of fixed-width fields. PmsRoomInquiry calls the
' private helpers in order: station id, business name, room number, then spacer. It then wraps the
' body with a leading code-1 character, a four-hex-digit sum of the body's character codes and a
' trailing code-4 character. Each helper logs failures and returns error text instead of throwing.
Imports PosExtensions.Utilities
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Public Class _pmsMSI

    'create spacer
    Private Function PMSSpacer(ByVal isPost As Boolean) As String
        Try
            Dim spacer As String = String.Empty
            Dim cnt As Integer = 0

            ' The non-post branch loops 28 to 42, adding 15 spaces. The post branch loops 100 to
            ' 219, adding 120.
            If Not isPost Then
                'add check in/out date and time, filter and room type
                For cnt = 28 To 42
                    spacer &= " "
                Next
            Else
                For cnt = 100 To 219
                    spacer &= " "
                Next
            End If

            Return spacer
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "PMS SPACER ERROR"
        End Try
    End Function

    'create block check character
    Private Function PMSBcc(ByVal tStr As String) As String
        Try
            Dim myBcc As String = String.Empty
            Dim tASC As Integer = 0
            Dim cnt As Integer = 0
            ' Sums the character codes of the whole string. The index walks from the last
            ' character back to the first, which leaves the total unchanged.
            For cnt = 0 To Len(tStr) - 1
                tASC = tASC + Asc(Mid(tStr, Len(tStr) - cnt, 1))
            Next
            ' Example: "AB" sums 65+66=131, which is "83" in hex and pads to "0083". A sum above
            ' FFFF gives more than four digits, since nothing truncates it.
            myBcc = Hex(tASC)
            If Len(myBcc) < 4 Then
                For cnt = 1 To 4 - Len(myBcc)
                    myBcc = "0" & myBcc.ToString
                Next
            End If
            Return myBcc
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "BCC ERROR"
        End Try
    End Function

    'build data field
    Private Function PmsPosStationId(ByVal posStationId As Integer) As String
        Try
            Dim dataField As String = String.Empty
            Dim cnt As Integer = 0

            ' Left keeps the first two characters, so 7 pads to "07" while 123 becomes "12".
            dataField = Left(Convert.ToString(posStationId), 2)
            If Len(dataField) < 2 Then
                For cnt = 1 To 2 - Len(dataField)
                    dataField = "0" & dataField
                Next
            End If

            Return dataField
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "STATION ID ERROR"
        End Try
    End Function

    'build room number
    Private Function PMSRoomNumber(ByVal RoomNumber As String) As String
        Try
            ' Cuts the room number to four characters and right-pads it with spaces, so "12"
            ' becomes "12" followed by two spaces.
            Dim mynumber As String = Left(RoomNumber, 4)
            If Len(mynumber) < 4 Then
                For i As Integer = 1 To 4 - Len(mynumber)
                    mynumber = mynumber & " "
                Next
            End If
            Return mynumber
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "ROOM NUMBER ERROR"
        End Try
    End Function

    'create message
    Public Async Function PmsRoomInquiry(ByVal roomNumber As String, ByVal retransmit As Boolean, ByVal posStationId As Integer) As Task(Of String)
        Try
            Dim pmsMessage As String = String.Empty

            'add pos station id - 3
            pmsMessage &= PmsPosStationId(posStationId)

            'add business name - 43
            pmsMessage &= Await PMSBusinessName()

            'add text - 2
            pmsMessage &= ChrW(2)

            'add ignore answer after - 1
            pmsMessage &= " "

            'add ignore answer before - 1
            pmsMessage &= "1"

            'add retransmit - 1
            If retransmit Then
                pmsMessage &= "R"
            Else
                pmsMessage &= " "
            End If

            'add room number - 4
            pmsMessage &= PMSRoomNumber(roomNumber)

            'add spaces (check in/out room type, filter) - 42
            pmsMessage &= PMSSpacer(False)

            'add reference number - 1
            pmsMessage &= "0"

            'add terminator - 1
            pmsMessage &= ChrW(3)

            'add block check characters - 4
            pmsMessage = ChrW(1) & pmsMessage & PMSBcc(pmsMessage)

            'add terminator - 1
            pmsMessage &= ChrW(4)

            ' When every helper succeeds, the body is 43 characters and the returned frame is 49.
            ' The checksum covers the body only, because PMSBcc receives pmsMessage before the
            ' code-1 prefix is joined.
            Return pmsMessage
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Any exception here returns this text instead of a message. A failing helper instead
            ' leaves its own error text inside the message.
            Return "ROOM INQUIRY MESSAGE ERROR"
        End Try
    End Function

    'Grab the business name setting, padded to 16 characters
    Private Async Function PMSBusinessName() As Task(Of String)
        Try
            Dim bName As String

            ' A missing setting falls back to an empty name, which pads to 16 spaces; longer names
            ' are cut to 16.
            bName = Left(Await MiscUtilities.GetString("BusinessName", ""), 16)
            If Len(bName) < 16 Then
                For i As Integer = 1 To 16 - Len(bName)
                    bName = bName & " "
                Next
            End If

            Return bName
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "BUSINESS NAME ERROR"
        End Try
    End Function

End Class
