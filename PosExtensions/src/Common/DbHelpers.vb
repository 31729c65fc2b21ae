' Shared helpers turn loosely typed values, such as column values that may hold DBNull, into typed
' results with a fallback. Each conversion function follows the same path: DBNull, or a value
' whose string form is empty, returns the fallback. Otherwise a Convert call or cast produces the
' result. Any exception is written to ErrorLog and the fallback is returned, so callers never see
' the exception. The helpers share no state and can be called in any order.
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports Newtonsoft.Json
Imports SettingsHelpers

Namespace Common

Public Class DbHelpers
    ''' <summary>
    ''' Nothing counts as not DBNull here, so only an actual DBNull instance yields True.
    ''' </summary>
    Public Shared Function IsDBNullStd(Expression As Object) As Boolean
        Dim returnValue As Boolean

        If Expression Is Nothing Then
            returnValue = False
        Else
            If TypeOf Expression Is DBNull Then
                returnValue = True
            Else
                returnValue = False
            End If
        End If

        Return returnValue
    End Function

    Public Shared Function StringOrDefault(ByVal value As Object, Optional ByVal defaultValue As String = "") As String
        Try
            ' Convert.ToString turns Nothing into an empty string, so Nothing also returns
            ' defaultValue, as does a real empty string.
            If DBNull.Value.Equals(value) Then
                Return defaultValue
            Else
                If String.IsNullOrEmpty(Convert.ToString(value)) Then
                    Return defaultValue
                Else
                    Return Convert.ToString(value)
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        Return defaultValue
    End Function
    ''' <summary>
    ''' An omitted defaultValue is 0. Convert.ToInt32 turns the string "12" into 12, rounds
    ''' fractional numbers to even (2.5 becomes 2), and throws on text such as "abc", which lands in
    ''' the Catch and returns the default.
    ''' </summary>
    Public Shared Function IntOrDefault(ByVal value As Object, Optional ByVal defaultValue As Integer = Nothing) As Integer
        Try
            If DBNull.Value.Equals(value) Then
                Return defaultValue
            Else
                If String.IsNullOrEmpty(Convert.ToString(value)) Then
                    Return defaultValue
                Else
                    Return Convert.ToInt32(value)
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        Return defaultValue
    End Function
    ''' <summary>
    ''' A value outside the Int16 range, such as 40000, makes Convert.ToInt16 throw an
    ''' OverflowException, so the default is returned after logging.
    ''' </summary>
    Public Shared Function ShortOrDefault(ByVal value As Object, Optional ByVal defaultValue As Short = Nothing) As Short
        Try
            If DBNull.Value.Equals(value) Then
                Return defaultValue
            Else
                If String.IsNullOrEmpty(Convert.ToString(value)) Then
                    Return defaultValue
                Else
                    Return Convert.ToInt16(value)
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        Return defaultValue
    End Function
    Public Shared Function DoubleOrDefault(ByVal value As Object, Optional ByVal defaultValue As Double = Nothing) As Double
        Try
            If DBNull.Value.Equals(value) Then
                Return defaultValue
            Else
                If String.IsNullOrEmpty(Convert.ToString(value)) Then
                    Return defaultValue
                Else
                    Return Convert.ToDouble(value)
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        Return defaultValue
    End Function

    ''' <summary>
    ''' Strings must read "True" or "False" in any letter case, so "1" or "yes" throws. Numeric
    ''' values give True when nonzero. An omitted defaultValue is False.
    ''' </summary>
    Public Shared Function BoolOrDefault(ByVal value As Object, Optional ByVal defaultValue As Boolean = Nothing) As Boolean
        Try
            If DBNull.Value.Equals(value) Then
                Return defaultValue
            Else
                If String.IsNullOrEmpty(Convert.ToString(value)) Then
                    Return defaultValue
                Else
                    Return Convert.ToBoolean(value)
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        Return defaultValue
    End Function

    ''' <summary>
    ''' An omitted defaultValue is DateTime.MinValue.
    ''' </summary>
    Public Shared Function DateOrDefault(ByVal value As Object, Optional ByVal defaultValue As DateTime = Nothing) As DateTime
        Try
            If DBNull.Value.Equals(value) Then
                Return defaultValue
            Else
                If String.IsNullOrEmpty(Convert.ToString(value)) Then
                    Return defaultValue
                Else
                    Return Convert.ToDateTime(value)
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        Return defaultValue
    End Function
    ''' <summary>
    ''' Only hours, minutes and seconds survive: a TimeSpan of 1.02:03:04.5 returns 02:03:04, and a
    ''' DateTime returns its time of day. Any other value goes through Convert.ToDateTime, so the
    ''' string "14:30" yields 14:30:00.
    ''' </summary>
    Public Shared Function IsTimeSpanNullOrEmpty(ByVal value As Object, Optional ByVal defaultValue As TimeSpan = Nothing) As TimeSpan
        Try
            If DBNull.Value.Equals(value) Then
                Return defaultValue
            Else
                If String.IsNullOrEmpty(Convert.ToString(value)) Then
                    Return defaultValue
                Else
                    If TypeOf value Is TimeSpan Then
                        Dim ts As TimeSpan = DirectCast(value, TimeSpan)
                        Return New TimeSpan(ts.Hours, ts.Minutes, ts.Seconds)
                    End If
                    Dim tp As DateTime = Convert.ToDateTime(value)
                    Return New TimeSpan(tp.Hour, tp.Minute, tp.Second)
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        Return defaultValue
    End Function

    Public Shared Function IsByteNullOrEmpty(ByVal value As Object, Optional ByVal defaultValue As Byte() = Nothing) As Byte()
        Try
            If DBNull.Value.Equals(value) Then
                Return defaultValue
            Else
                If String.IsNullOrEmpty(Convert.ToString(value)) Then
                    Return defaultValue
                Else
                    ' The string form of a byte array is never empty, so it reaches this cast. Any
                    ' other non-empty value makes TryCast return Nothing rather than defaultValue.
                    Return TryCast(value, Byte())
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        Return defaultValue
    End Function
End Class

End Namespace
