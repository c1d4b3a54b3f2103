' Part of the SQL Server stand-in: the TDS wire format (packets, tokens, typed values).
Imports System.Net.Sockets

Public Enum ColKind
    Int
    BigInt
    SmallInt
    Bit
    [Decimal]
    Real
    DateTime
    NVarChar
    VarBinary
End Enum

Public Class Col
    Public Name As String
    Public Kind As ColKind
    Public Scale As Integer
End Class

''' <summary>A server-side error with SQL Server's number, sent as an ERROR token.</summary>
Public Class SqlError
    Inherits Exception
    Public Number As Integer
    Public Severity As Integer
    Public Sub New(ByVal num As Integer, ByVal msg As String, Optional ByVal sev As Integer = 16)
        MyBase.New(msg)
        Number = num
        Severity = sev
    End Sub
End Class

''' <summary>Collects response tokens and sends them as TDS tabular-result packets.</summary>
Public Class TdsWriter
    Public ReadOnly Buffer As New MemoryStream
    Public Shared ReadOnly Collation As Byte() = {&H4, &H4, &HD0, &H0, &H0}   ' Chinese_Taiwan_Stroke_CI_AS
    Public PacketSize As Integer = 4096

    Public Sub B(ByVal v As Integer)
        Buffer.WriteByte(CByte(v And &HFF))
    End Sub
    Public Sub U16(ByVal v As Integer)
        B(v) : B(v >> 8)
    End Sub
    Public Sub I32(ByVal v As Integer)
        Buffer.Write(BitConverter.GetBytes(v), 0, 4)
    End Sub
    Public Sub I64(ByVal v As Long)
        Buffer.Write(BitConverter.GetBytes(v), 0, 8)
    End Sub
    Public Sub Bytes(ByVal v As Byte())
        Buffer.Write(v, 0, v.Length)
    End Sub
    Public Sub BVarChar(ByVal s As String)
        B(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub
    Public Sub UsVarChar(ByVal s As String)
        U16(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    Private Shared Function BVarCharBytes(ByVal s As String) As Byte()
        Dim l As New List(Of Byte) From {CByte(s.Length)}
        l.AddRange(Encoding.Unicode.GetBytes(s))
        Return l.ToArray()
    End Function

    Public Sub EnvChange(ByVal type As Integer, ByVal newValue As String, ByVal oldValue As String)
        Dim body As New List(Of Byte) From {CByte(type)}
        body.AddRange(BVarCharBytes(newValue))
        body.AddRange(BVarCharBytes(oldValue))
        B(&HE3) : U16(body.Count) : Bytes(body.ToArray())
    End Sub

    Public Sub EnvCollation()
        B(&HE3) : U16(8) : B(7) : B(5) : Bytes(Collation) : B(0)
    End Sub

    Public Sub LoginAck()
        Dim body As New List(Of Byte) From {1, &H74, 0, 0, 4}
        body.AddRange(BVarCharBytes("Microsoft SQL Server"))
        body.AddRange(New Byte() {15, 0, 7, &HD0})
        B(&HAD) : U16(body.Count) : Bytes(body.ToArray())
    End Sub

    Public Sub Message(ByVal token As Integer, ByVal number As Integer, ByVal severity As Integer, ByVal text As String, Optional ByVal proc As String = "")
        Dim start As Long
        B(token)
        Dim lenPos As Long = Buffer.Position
        U16(0)
        start = Buffer.Position
        ' The server name is always SBP and the line number is always 1, whereas SQL Server sends
        ' its own name and the line of the failing statement.
        I32(number) : B(1) : B(severity) : UsVarChar(text) : BVarChar("SBP") : BVarChar(proc) : I32(1)
        Dim total As Integer = CInt(Buffer.Position - start)
        Buffer.Position = lenPos
        U16(total)
        Buffer.Position = Buffer.Length
    End Sub

    Public Sub Done(ByVal token As Integer, ByVal status As Integer, ByVal curCmd As Integer, ByVal count As Long)
        B(token) : U16(status) : U16(curCmd) : I64(count)
    End Sub

    Public Sub ReturnStatus(ByVal v As Integer)
        B(&H79) : I32(v)
    End Sub

    Public Sub ColMetadata(ByVal cols As List(Of Col))
        B(&H81) : U16(cols.Count)
        For Each c In cols
            ' Every column gets user type 0 and the same flags, whatever its real definition.
            I32(0) : U16(&H9)
            TypeInfo(c)
            BVarChar(c.Name)
        Next
    End Sub

    Public Sub TypeInfo(ByVal c As Col)
        Select Case c.Kind
            Case ColKind.Int : B(&H26) : B(4)
            Case ColKind.BigInt : B(&H26) : B(8)
            Case ColKind.SmallInt : B(&H26) : B(2)
            Case ColKind.Bit : B(&H68) : B(1)
            ' Decimal columns always report precision 38, whatever precision was declared.
            Case ColKind.Decimal : B(&H6A) : B(17) : B(38) : B(c.Scale)
            Case ColKind.Real : B(&H6D) : B(4)
            Case ColKind.DateTime : B(&H6F) : B(8)
            ' Text and binary columns always report the max length, so their values are sent in
            ' the chunked form that Value writes.
            Case ColKind.NVarChar : B(&HE7) : U16(&HFFFF) : Bytes(Collation)
            Case ColKind.VarBinary : B(&HA5) : U16(&HFFFF)
        End Select
    End Sub

    ''' <summary>Writes one value in the column's wire form; v is Nothing or DBNull for NULL.</summary>
    Public Sub Value(ByVal c As Col, ByVal v As Object)
        Dim isNull As Boolean = v Is Nothing OrElse TypeOf v Is DBNull
        Select Case c.Kind
            Case ColKind.Int, ColKind.BigInt, ColKind.SmallInt
                If isNull Then B(0) : Return
                Dim n As Long = Convert.ToInt64(Engine.ToNumber(v))
                Select Case c.Kind
                    Case ColKind.Int : B(4) : I32(CInt(n))
                    Case ColKind.BigInt : B(8) : I64(n)
                    Case Else : B(2) : U16(CInt(n))
                End Select
            Case ColKind.Bit
                If isNull Then B(0) : Return
                B(1) : B(If(Convert.ToDouble(Engine.ToNumber(v)) <> 0, 1, 0))
            Case ColKind.Decimal
                If isNull Then B(0) : Return
                Dim d As Decimal = Convert.ToDecimal(Engine.ToNumber(v))
                Dim scaled As New Numerics.BigInteger(Decimal.Round(Math.Abs(d) * CDec(10 ^ c.Scale), 0))
                Dim mag As Byte() = scaled.ToByteArray()
                B(17) : B(If(d < 0, 0, 1))
                Dim m(15) As Byte
                Array.Copy(mag, m, Math.Min(16, mag.Length))
                Bytes(m)
            Case ColKind.Real
                If isNull Then B(0) : Return
                B(4) : Bytes(BitConverter.GetBytes(Convert.ToSingle(Engine.ToNumber(v))))
            Case ColKind.DateTime
                Dim dt As Object = If(isNull, Nothing, Engine.ToDate(v))
                If dt Is Nothing Then B(0) : Return
                Dim t As Date = CDate(dt)
                Dim days As Integer = CInt((t.Date - New Date(1900, 1, 1)).TotalDays)
                Dim ticks As Integer = CInt(Math.Round(t.TimeOfDay.TotalMilliseconds * 300 / 1000))
                B(8) : I32(days) : I32(ticks)
            Case ColKind.NVarChar, ColKind.VarBinary
                If isNull Then I64(-1) : Return
                Dim data As Byte()
                If c.Kind = ColKind.VarBinary AndAlso TypeOf v Is Byte() Then
                    data = CType(v, Byte())
                Else
                    data = Encoding.Unicode.GetBytes(Engine.ToText(v))
                End If
                I64(data.Length)
                If data.Length > 0 Then I32(data.Length) : Bytes(data)
                I32(0)
        End Select
    End Sub

    Public Sub Send(ByVal stream As Stream)
        Dim data As Byte() = Buffer.ToArray()
        Buffer.SetLength(0)
        Dim room As Integer = PacketSize - 8
        Dim pos As Integer = 0
        Dim id As Integer = 1
        Do
            Dim n As Integer = Math.Min(room, data.Length - pos)
            Dim last As Boolean = pos + n >= data.Length
            ' The SPID bytes of the header stay zero, whereas SQL Server puts the session's spid
            ' there.
            Dim header As Byte() = {4, CByte(If(last, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And &HFF), 0, 0, CByte(id And &HFF), 0}
            stream.Write(header, 0, 8)
            stream.Write(data, pos, n)
            pos += n
            id += 1
            If last Then Exit Do
        Loop
        stream.Flush()
    End Sub
End Class

''' <summary>Reads the typed values of an incoming message.</summary>
Public Class TdsReader
    Public ReadOnly Data As Byte()
    Public Pos As Integer

    Public Sub New(ByVal d As Byte())
        Data = d
    End Sub
    Public Function B() As Integer
        Pos += 1
        Return Data(Pos - 1)
    End Function
    Public Function U16() As Integer
        Pos += 2
        Return Data(Pos - 2) Or (CInt(Data(Pos - 1)) << 8)
    End Function
    Public Function I32() As Integer
        Pos += 4
        Return BitConverter.ToInt32(Data, Pos - 4)
    End Function
    Public Function I64() As Long
        Pos += 8
        Return BitConverter.ToInt64(Data, Pos - 8)
    End Function
    Public Function Take(ByVal n As Integer) As Byte()
        Dim r(n - 1) As Byte
        Array.Copy(Data, Pos, r, 0, n)
        Pos += n
        Return r
    End Function
    Public Function UniChars(ByVal n As Integer) As String
        Return Encoding.Unicode.GetString(Take(n * 2))
    End Function
    Public ReadOnly Property AtEnd() As Boolean
        Get
            Return Pos >= Data.Length
        End Get
    End Property

    ''' <summary>Reads one RPC parameter value by its TYPE_INFO; returns (declared type, value).</summary>
    Public Function TypedValue(ByRef typeName As String) As Object
        Dim t As Integer = B()
        Select Case t
            Case &H26, &H68, &H6D, &H6F
                B()
                Dim n As Integer = B()
                typeName = Choose(Array.IndexOf(New Integer() {&H26, &H68, &H6D, &H6F}, t) + 1, "int", "bit", "float", "datetime").ToString
                If n = 0 Then Return Nothing
                Select Case t
                    ' A one-byte integer is reported as int, as is every other width.
                    Case &H26 : Return If(n = 1, CLng(B()), If(n = 2, CLng(CShort(U16() And &HFFFF)), If(n = 4, CLng(I32()), I64())))
                    Case &H68 : Return CLng(B())
                    Case &H6D : Return If(n = 4, CDbl(BitConverter.ToSingle(Take(4), 0)), BitConverter.ToDouble(Take(8), 0))
                    Case Else : Return ReadDateTime(n)
                End Select
            Case &H6C
                B() : B()
                Dim scale As Integer = B()
                typeName = "decimal"
                Dim n As Integer = B()
                If n = 0 Then Return Nothing
                Dim sign As Integer = B()
                Dim mag As New List(Of Byte)(Take(n - 1))
                mag.Add(0)
                Dim v As Decimal = CDec(New Numerics.BigInteger(mag.ToArray())) / CDec(10 ^ scale)
                ' The decimal is returned as a Double, so any digits beyond a Double's precision
                ' are lost, unlike SQL Server's exact decimal.
                Return CDbl(If(sign = 0, -v, v))
            Case &HA7, &HE7
                U16()
                Dim coll As Byte() = Take(5)
                Dim n As Integer = U16()
                typeName = If(t = &HE7, "nvarchar", "varchar")
                If n = &HFFFF Then Return Nothing
                Dim raw As Byte() = Take(n)
                If t = &HE7 Then Return Encoding.Unicode.GetString(raw)
                Return CodePage(coll).GetString(raw)
            Case &H22
                I32()
                typeName = "varbinary"
                Dim n As Integer = I32()
                If n = -1 Then Return Nothing
                Return Take(n)
            Case Else
                ' Parameter types such as date, uniqueidentifier or money end here, though SQL
                ' Server accepts them.
                Throw New SqlError(8016, "The incoming tabular data stream (TDS) remote procedure call (RPC) protocol stream is incorrect. Type " & t & " is not supported.")
        End Select
    End Function

    Private Function ReadDateTime(ByVal n As Integer) As String
        If n = 4 Then
            Dim days As Integer = U16()
            Dim mins As Integer = U16()
            Return Engine.DateText(New Date(1900, 1, 1).AddDays(days).AddMinutes(mins))
        End If
        Dim d As Integer = I32()
        Dim ticks As Integer = I32()
        Return Engine.DateText(New Date(1900, 1, 1).AddDays(d).AddMilliseconds(Math.Round(ticks * 1000.0 / 300)))
    End Function

    Private Shared Function CodePage(ByVal coll As Byte()) As Encoding
        Dim lcid As Integer = coll(0) Or (CInt(coll(1)) << 8) Or ((CInt(coll(2)) And &HF) << 16)
        Try
            Return Encoding.GetEncoding(Globalization.CultureInfo.GetCultureInfo(lcid).TextInfo.ANSICodePage)
        Catch ex As Exception
            Return Encoding.GetEncoding(950)
        End Try
    End Function
End Class
