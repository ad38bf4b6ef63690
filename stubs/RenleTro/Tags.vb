' Stand-in for the maker's RenleTro RFID and CabineTRACK tag libraries, written from how the
' program's files call them.
'
' A tag is a 96-bit EPC written as 24 hexadecimal digits. A reading may instead carry 32 digits:
' the 16-bit PC word, the 24-digit EPC and the 16-bit CRC, in that order. With 24 digits the PC is
' 3000 (hex: six EPC words, no options) and the CRC is computed as on the air interface (CRC-16,
' polynomial 1021, preset FFFF, result inverted, over PC and EPC).
' Bits are counted from 0 = the most significant bit of the first EPC digit. The first 8 bits (the
' header) say how the rest is laid out:
'
'   Header 35 (hex): AWC96
'     bits  8-35  ManagerNumber
'     bits 36-59  ObjectClass (the item): ItemID is its decimal text, or "NRI" when it is 0
'     bits 60-95  SerialNumber; bits 60-75 are also Encoded_Timestamp, days after 2000-01-01
'     bits 91-94  Data_4   bit 95 EPCPadding
'     Checksum is the exclusive-or of the 12 EPC bytes.
' Any other header gives a plain EPC96 (header, PC, CRC and EPC only).
Imports System.Globalization
Imports RenleTro.CabineTRACK.AWC

Namespace RenleTro.RFID.EPCglobal

    ''' <summary>A 96-bit EPC read from a tag.</summary>
    Public Class EPC96
        Private Shared ReadOnly BaseDate As New Date(2000, 1, 1)
        Private ReadOnly mBytes() As Byte

        Protected Sub New(EpcBytes() As Byte, PC As Integer, CRC As Integer)
            mBytes = EpcBytes
            Me.PC = PC
            Me.CRC = CRC
        End Sub

        ''' <summary>Decodes 24 (EPC) or 32 (PC, EPC, CRC) hex digits; Nothing when the text is neither.</summary>
        Public Shared Function Parse(Hex As String) As EPC96
            If Hex Is Nothing Then Return Nothing
            Hex = Hex.Trim()
            If Hex.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then Hex = Hex.Substring(2)
            If (Hex.Length <> 24 AndAlso Hex.Length <> 32) OrElse Not Hex.All(AddressOf Uri.IsHexDigit) Then Return Nothing
            Dim All() As Byte = Enumerable.Range(0, Hex.Length \ 2).Select(Function(i) Byte.Parse(Hex.Substring(i * 2, 2), NumberStyles.HexNumber)).ToArray()
            Dim Epc() As Byte, PC As Integer, CRC As Integer
            If All.Length = 16 Then
                PC = All(0) * 256 + All(1)
                Epc = All.Skip(2).Take(12).ToArray()
                CRC = All(14) * 256 + All(15)
            Else
                PC = &H3000
                Epc = All
                CRC = Crc16(New Byte() {CByte(PC >> 8), CByte(PC And &HFF)}.Concat(Epc))
            End If
            Select Case Epc(0)
                Case AWC96.HeaderValue : Return New AWC96(Epc, PC, CRC)
                Case Else : Return New EPC96(Epc, PC, CRC)
            End Select
        End Function

        Private Shared Function Crc16(Data As IEnumerable(Of Byte)) As Integer
            Dim Crc As Integer = &HFFFF
            For Each B As Byte In Data
                Crc = Crc Xor (CInt(B) << 8)
                For i As Integer = 1 To 8
                    Crc = If((Crc And &H8000) <> 0, ((Crc << 1) Xor &H1021), Crc << 1) And &HFFFF
                Next
            Next
            Return (Not Crc) And &HFFFF
        End Function

        ''' <summary>The Width bits starting at bit Offset (0 = most significant bit of the EPC).</summary>
        Protected Function Bits(Offset As Integer, Width As Integer) As Long
            Dim Value As Long = 0
            For i As Integer = Offset To Offset + Width - 1
                Value = (Value << 1) Or ((mBytes(i \ 8) >> (7 - (i Mod 8))) And 1)
            Next
            Return Value
        End Function

        Protected Shared Function DaysAfter2000(Days As Long) As Date
            Return BaseDate.AddDays(Days)
        End Function

        Public ReadOnly Property PC As Integer
        Public ReadOnly Property CRC As Integer

        ''' <summary>The EPC as 24 upper-case hex digits.</summary>
        Public ReadOnly Property EPC As String
            Get
                Return String.Concat(mBytes.Select(Function(b) b.ToString("X2")))
            End Get
        End Property

        Public ReadOnly Property Header As Integer
            Get
                Return mBytes(0)
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return EPC
        End Function
    End Class
End Namespace

Namespace RenleTro.CabineTRACK.AWC

    Public Class AWC96
        Inherits RFID.EPCglobal.EPC96

        Friend Const HeaderValue As Byte = &H35

        Friend Sub New(EpcBytes() As Byte, PC As Integer, CRC As Integer)
            MyBase.New(EpcBytes, PC, CRC)
        End Sub

        Public ReadOnly Property ManagerNumber As Integer
            Get
                Return CInt(Bits(8, 28))
            End Get
        End Property
        Public ReadOnly Property ObjectClass As Integer
            Get
                Return CInt(Bits(36, 24))
            End Get
        End Property
        Public ReadOnly Property ItemID As String
            Get
                Return If(ObjectClass = 0, "NRI", ObjectClass.ToString(CultureInfo.InvariantCulture))
            End Get
        End Property
        Public ReadOnly Property SerialNumber As Long
            Get
                Return Bits(60, 36)
            End Get
        End Property
        Public ReadOnly Property Encoded_Timestamp As Date
            Get
                Return DaysAfter2000(Bits(60, 16))
            End Get
        End Property
        Public ReadOnly Property Data_4 As Integer
            Get
                Return CInt(Bits(91, 4))
            End Get
        End Property
        Public ReadOnly Property EPCPadding As Integer
            Get
                Return CInt(Bits(95, 1))
            End Get
        End Property
        Public ReadOnly Property Checksum As Integer
            Get
                Dim X As Integer = 0
                For i As Integer = 0 To 88 Step 8
                    X = X Xor CInt(Bits(i, 8))
                Next
                Return X
            End Get
        End Property
    End Class
End Namespace

Namespace RenleTro.CabineTRACK.AWC
    <HideModuleName>
    Public Module StatusTypes
        ''' <summary>The status type of a record made when a roll is complete.</summary>
        Public Const STATUSTYPE_ROLL_COMPLETE As Char = "C"c
    End Module
End Namespace
