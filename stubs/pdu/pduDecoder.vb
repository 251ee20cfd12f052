' Stand-in for the pduDecoder component (SMS PDU decoder) that EasySMS's FormInbox uses to read the
' text of a received message from its PDU hex: the SMS-SUBMIT that pduEncoder writes (as the NetShell
' gateway hands it on) or an SMS-DELIVER, user data in the GSM 7-bit default alphabet. Only the
' member EasySMS calls.
Imports pduEncoder

Namespace pduDecoder

    Public Class decoder

        ''' <summary>
        ''' The message text of a PDU in hex, e.g. "0011000081000000AD05E8329BFD06" gives "hello".
        ''' </summary>
        Public Shared Function getString(ByVal pdu As String) As String
            Dim b(pdu.Length \ 2 - 1) As Integer
            For i As Integer = 0 To b.Length - 1
                b(i) = Convert.ToInt32(pdu.Substring(i * 2, 2), 16)
            Next
            Dim p As Integer = 1 + b(0) ' past the SMSC address
            Dim first As Integer = b(p)
            p += 1
            If (first And 3) = 1 Then p += 1 ' SMS-SUBMIT: TP-MR
            p += 2 + (b(p) + 1) \ 2 ' TP-DA / TP-OA: digit count, type, semi-octets
            Dim dcs As Integer = b(p + 1)
            p += 2 ' TP-PID, TP-DCS
            If (first And 3) = 0 Then
                p += 7 ' SMS-DELIVER: TP-SCTS
            ElseIf ((first >> 3) And 3) = 2 Then
                p += 1 ' relative TP-VP
            ElseIf ((first >> 3) And 3) <> 0 Then
                p += 7 ' absolute or enhanced TP-VP
            End If
            If (dcs And &HC) <> 0 Then
                Throw New NotSupportedException("The message is not in the GSM 7-bit alphabet (TP-DCS " & dcs.ToString("X2") & ").")
            End If
            Dim udl As Integer = b(p)
            p += 1

            ' Septet i starts at bit 7 * i of the user data, low bit first.
            Dim text As New System.Text.StringBuilder
            Dim escaped As Boolean = False
            For i As Integer = 0 To udl - 1
                Dim bit As Integer = i * 7
                Dim v As Integer = b(p + bit \ 8) >> (bit Mod 8)
                If bit Mod 8 > 1 Then v = v Or (b(p + bit \ 8 + 1) << (8 - bit Mod 8))
                v = v And &H7F
                If escaped Then
                    Dim x As Integer = Array.IndexOf(ExtCodes, v)
                    text.Append(If(x >= 0, ExtChars(x), Basic(v)))
                    escaped = False
                ElseIf v = Escape Then
                    escaped = True
                Else
                    text.Append(Basic(v))
                End If
            Next
            Return text.ToString()
        End Function

    End Class

End Namespace
