' Stand-in for the pduEncoder component (SMS PDU encoder) that EasySMS's FrmClient uses to turn a
' message into the PDU text the NetShell gateway takes: a GSM 03.38 SMS-SUBMIT PDU in hex, the user
' data in the GSM 7-bit default alphabet, packed 8 septets to 7 octets. Only the members EasySMS calls.
Namespace pduEncoder

    Public Enum ENUM_MESSAGE_VALADITY_PERIOD
        ' TP-VP, relative format: 168..196 are (VP - 166) days, so 7 days is 173.
        ONEWEEK = 173
    End Enum

    Public Enum ENUM_MESSAGE_ENCODING
        ' TP-DCS alphabet bits.
        DEFAULT_7_BIT = &H0
    End Enum

    Public Enum ENUM_MESSAGE_CLASS
        ' TP-DCS without a message class.
        UNKNOWNOREAL = &H0
    End Enum

    Public Enum ENUM_MESSAGE_PROTOCOL_IDENTIFIER
        ' TP-PID: plain short message.
        UNKOWNOREAL = &H0
    End Enum

    ''' <summary>
    ''' The GSM 03.38 default alphabet (index = septet) and its extension table (reached by the
    ''' escape septet 27), shared with the decoder.
    ''' </summary>
    Friend Module Gsm7
        Friend ReadOnly Basic As String = "@£$¥èéùìòÇ" & vbLf & "Øø" & vbCr & "ÅåΔ_ΦΓΛΩΠΨΣΘΞ" & ChrW(27) & "ÆæßÉ !""#¤%&'()*+,-./0123456789:;<=>?¡ABCDEFGHIJKLMNOPQRSTUVWXYZÄÖÑÜ§¿abcdefghijklmnopqrstuvwxyzäöñüà"
        Friend ReadOnly ExtChars As String = "^{}\[~]|€"
        Friend ReadOnly ExtCodes() As Integer = {&H14, &H28, &H29, &H2F, &H3C, &H3D, &H3E, &H40, &H65}
        Friend Const Escape As Integer = 27
    End Module

    ''' <summary>
    ''' A plain SMS-SUBMIT. A character outside the GSM alphabet is sent as "?"; one message holds
    ''' 160 septets (an extension character takes two), and a longer text is refused.
    ''' </summary>
    Public Class TextMessage
        Private _pdu As String

        Public Sub New(ByVal text As String, ByVal statusReportRequest As Boolean, ByVal validity As ENUM_MESSAGE_VALADITY_PERIOD, ByVal encoding As ENUM_MESSAGE_ENCODING, ByVal messageClass As ENUM_MESSAGE_CLASS, ByVal protocol As ENUM_MESSAGE_PROTOCOL_IDENTIFIER, Optional ByVal destination As String = "")
            _pdu = Build(text, statusReportRequest, validity, encoding Or messageClass, protocol, destination)
        End Sub

        Private Shared Function Build(ByVal text As String, ByVal statusReportRequest As Boolean, ByVal validity As Integer, ByVal dcs As Integer, ByVal pid As Integer, ByVal destination As String) As String
            Dim septets As New List(Of Integer)
            For Each c As Char In text
                Dim i As Integer = Basic.IndexOf(c)
                If i >= 0 AndAlso i <> Escape Then
                    septets.Add(i)
                ElseIf ExtChars.IndexOf(c) >= 0 Then
                    septets.Add(Escape)
                    septets.Add(ExtCodes(ExtChars.IndexOf(c)))
                Else
                    septets.Add(Basic.IndexOf("?"c))
                End If
            Next
            If septets.Count > 160 Then
                Throw New ArgumentException("The message needs " & septets.Count & " characters of the GSM alphabet; one SMS holds 160.")
            End If

            ' First octet: SMS-SUBMIT (01) with a relative validity period (VPF 10), TP-SRR when asked.
            Dim pdu As New System.Text.StringBuilder("00") ' no SMSC: the phone's default one
            pdu.Append(Hex2(&H11 Or If(statusReportRequest, &H20, 0)))
            pdu.Append("00") ' TP-MR, set by the phone
            ' TP-DA: digit count, type of number (91 international, 81 unknown), BCD semi-octets
            ' swapped in pairs and padded with F.
            Dim digits As String = destination.TrimStart("+"c)
            pdu.Append(Hex2(digits.Length)).Append(If(destination.StartsWith("+"), "91", "81"))
            If digits.Length Mod 2 = 1 Then digits &= "F"
            For i As Integer = 0 To digits.Length - 1 Step 2
                pdu.Append(digits(i + 1)).Append(digits(i))
            Next
            pdu.Append(Hex2(pid)).Append(Hex2(dcs)).Append(Hex2(validity))
            pdu.Append(Hex2(septets.Count))
            ' Septets packed from the low bit up: each octet takes the bits left over from the
            ' septet before it and the low bits of the next.
            Dim acc As Integer = 0, bits As Integer = 0
            For Each s As Integer In septets
                acc = acc Or (s << bits)
                bits += 7
                While bits >= 8
                    pdu.Append(Hex2(acc And &HFF))
                    acc >>= 8
                    bits -= 8
                End While
            Next
            If bits > 0 Then pdu.Append(Hex2(acc))
            Return pdu.ToString()
        End Function

        Private Shared Function Hex2(ByVal value As Integer) As String
            Return value.ToString("X2")
        End Function

        Public Overrides Function ToString() As String
            Return _pdu
        End Function
    End Class

    ''' <summary>
    ''' A flash SMS: the same SMS-SUBMIT in the 7-bit alphabet with message class 0 (TP-DCS 10:
    ''' class bits meaningful, class 0), which the phone shows at once without storing it.
    ''' </summary>
    Public Class FlashMessage
        Inherits TextMessage

        Public Sub New(ByVal text As String, ByVal statusReportRequest As Boolean, ByVal validity As ENUM_MESSAGE_VALADITY_PERIOD, Optional ByVal destination As String = "")
            MyBase.New(text, statusReportRequest, validity, ENUM_MESSAGE_ENCODING.DEFAULT_7_BIT, CType(&H10, ENUM_MESSAGE_CLASS), ENUM_MESSAGE_PROTOCOL_IDENTIFIER.UNKOWNOREAL, destination)
        End Sub
    End Class

End Namespace
