' The TDS 7.4 side of the stand-in: packets, PRELOGIN, LOGIN7, SQLBatch, RPC (sp_executesql),
' transaction manager requests and attention, written from the [MS-TDS] specification.

''' <summary>Builds the token stream of one response (little-endian).</summary>
Public Class TdsWriter
    Public ReadOnly M As New MemoryStream
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34} ' LCID 1033, case-insensitive
    Sub B(v As Integer)
        M.WriteByte(CByte(v And &HFF))
    End Sub
    Sub Raw(b As Byte())
        M.Write(b, 0, b.Length)
    End Sub
    Sub U16(v As Integer)
        Raw(BitConverter.GetBytes(CUShort(v And &HFFFF)))
    End Sub
    Sub I32(v As Integer)
        Raw(BitConverter.GetBytes(v))
    End Sub
    Sub I64(v As Long)
        Raw(BitConverter.GetBytes(v))
    End Sub
    Sub BVar(s As String)
        B(s.Length) : Raw(Encoding.Unicode.GetBytes(s))
    End Sub
    Sub UsVar(s As String)
        U16(s.Length) : Raw(Encoding.Unicode.GetBytes(s))
    End Sub
    ''' <summary>A token whose body starts with a 2-byte length.</summary>
    Sub Tok(t As Integer, body As TdsWriter)
        B(t) : U16(CInt(body.M.Length)) : Raw(body.M.ToArray())
    End Sub
    Sub Done(t As Integer, status As Integer, curCmd As Integer, count As Long)
        B(t) : U16(status) : U16(curCmd) : I64(count)
    End Sub
    Sub Err(number As Integer, cls As Integer, msg As String)
        Dim w As New TdsWriter
        w.I32(number) : w.B(1) : w.B(cls) : w.UsVar(msg) : w.BVar("localhost") : w.BVar("") : w.I32(1)
        Tok(&HAA, w)
    End Sub
    Sub Env(type As Integer, nv As Byte(), ov As Byte())
        Dim w As New TdsWriter
        w.B(type) : w.B(nv.Length) : w.Raw(nv) : w.B(ov.Length) : w.Raw(ov)
        Tok(&HE3, w)
    End Sub
    Sub EnvStr(type As Integer, nv As String, ov As String)
        Dim w As New TdsWriter
        w.B(type) : w.BVar(nv) : w.BVar(ov)
        Tok(&HE3, w)
    End Sub
End Class

''' <summary>Reads a request's bytes.</summary>
Public Class TdsReader
    Public Buf As Byte(), Pos As Integer
    Sub New(b As Byte(), p As Integer)
        Buf = b : Pos = p
    End Sub
    Function U8() As Integer
        Pos += 1 : Return Buf(Pos - 1)
    End Function
    Function U16() As Integer
        Pos += 2 : Return BitConverter.ToUInt16(Buf, Pos - 2)
    End Function
    Function I32() As Integer
        Pos += 4 : Return BitConverter.ToInt32(Buf, Pos - 4)
    End Function
    Function I64() As Long
        Pos += 8 : Return BitConverter.ToInt64(Buf, Pos - 8)
    End Function
    Function Bytes(n As Integer) As Byte()
        Dim r(n - 1) As Byte
        Array.Copy(Buf, Pos, r, 0, n) : Pos += n : Return r
    End Function
    Function BVar() As String
        Dim n = U8() : Return Encoding.Unicode.GetString(Bytes(n * 2))
    End Function
    Function DateTime8() As Date
        Dim days = I32(), ticks = CUInt(I32() And &HFFFFFFFFL)
        Return New Date(1900, 1, 1).AddDays(days).AddMilliseconds(Math.Round(ticks * 10 / 3.0))
    End Function

    ''' <summary>One RPC parameter value with its TYPE_INFO; DBNull for NULL.</summary>
    Function Value() As Object
        Dim t = U8()
        Select Case t
            Case &H30 : Return CLng(U8())
            Case &H32 : Return U8() <> 0
            Case &H34 : Pos += 2 : Return CLng(BitConverter.ToInt16(Buf, Pos - 2))
            Case &H38 : Return CLng(I32())
            Case &H7F : Return I64()
            Case &H3B : Pos += 4 : Return CDbl(BitConverter.ToSingle(Buf, Pos - 4))
            Case &H3E : Pos += 8 : Return BitConverter.ToDouble(Buf, Pos - 8)
            Case &H3D : Return DateTime8()
            Case &H3C : Return Money(8)
            Case &H7A : Return Money(4)
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24
                U8()
                Dim l = U8()
                If l = 0 Then Return DBNull.Value
                Select Case t
                    Case &H26
                        Dim v As Long = If(l = 1, U8(), If(l = 2, CLng(BitConverter.ToInt16(Bytes(2), 0)), If(l = 4, I32(), I64())))
                        Return v
                    Case &H68 : Return U8() <> 0
                    Case &H6D
                        If l = 4 Then Pos += 4 : Return CDbl(BitConverter.ToSingle(Buf, Pos - 4))
                        Pos += 8 : Return BitConverter.ToDouble(Buf, Pos - 8)
                    Case &H6E : Return Money(l)
                    Case &H6F
                        If l = 8 Then Return DateTime8()
                        Return New Date(1900, 1, 1).AddDays(U16()).AddMinutes(U16())
                    Case Else : Return New Guid(Bytes(16)).ToString()
                End Select
            Case &H6A, &H6C
                U8() : U8()
                Dim scale = U8(), l = U8()
                If l = 0 Then Return DBNull.Value
                Dim sign = U8()
                Dim mag = New Numerics.BigInteger(Bytes(l - 1).Concat({CByte(0)}).ToArray())
                ' Decimal and numeric parameters become Double, so digits beyond Double's
                ' precision are lost, unlike SQL Server, which keeps them exact.
                Dim d = CDbl(mag) / Math.Pow(10, scale)
                Return If(sign = 1, d, -d)
            Case &HA7, &HAF, &HE7, &HEF, &HA5, &HAD, &H23, &H63, &H22
                Dim isLong = t = &H23 OrElse t = &H63 OrElse t = &H22
                Dim maxLen = If(isLong, I32(), U16())
                If t <> &HA5 AndAlso t <> &HAD AndAlso t <> &H22 Then Pos += 5
                Dim data As Byte()
                If maxLen = &HFFFF AndAlso Not isLong Then
                    If I64() = -1 Then Return DBNull.Value
                    Dim ms As New MemoryStream
                    Do
                        Dim n = I32()
                        If n = 0 Then Exit Do
                        ms.Write(Bytes(n), 0, n)
                    Loop
                    data = ms.ToArray()
                Else
                    Dim n = If(isLong, I32(), U16())
                    If n = &HFFFF OrElse n = -1 Then Return DBNull.Value
                    data = Bytes(n)
                End If
                If t = &HE7 OrElse t = &HEF OrElse t = &H63 Then Return Encoding.Unicode.GetString(data)
                If t = &HA5 OrElse t = &HAD OrElse t = &H22 Then Return data
                Return Encoding.Latin1.GetString(data)
            Case Else
                Throw New NotSupportedException("parameter type 0x" & t.ToString("X2") & " is not supported")
        End Select
    End Function

    Function Money(l As Integer) As Double
        If l = 4 Then Return I32() / 10000.0
        Dim hi As Long = I32(), lo As Long = I32() And &HFFFFFFFFL
        Return ((hi << 32) Or lo) / 10000.0
    End Function
End Class

''' <summary>One client connection.</summary>
Public Class TdsConn
    ReadOnly Sock As TcpClient, Ns As NetworkStream
    Dim Sess As SqlSession, Xact As Long

    Sub New(c As TcpClient)
        Sock = c : Ns = c.GetStream()
    End Sub

    Sub Serve()
        Try
            Do
                Dim typ = 0, status = 0
                Dim msg = ReadMessage(typ, status)
                If msg Is Nothing Then Exit Do
                Dim w As New TdsWriter
                If (status And &H18) <> 0 AndAlso Sess IsNot Nothing Then Sess.Reset()
                Select Case typ
                    Case &H12 : PreLogin(w)
                    Case &H10
                        If Not Login(msg, w) Then Send(w) : Exit Do
                    Case 1 : Batch(msg, w)
                    Case 3 : Rpc(msg, w)
                    Case &HE : Tm(msg, w)
                    ' An attention request gets a DONE with only the attention bit set, and
                    ' nothing is cancelled. Each request has already been answered in full before
                    ' the next message is read.
                    Case 6 : w.Done(&HFD, &H20, 0, 0)
                    Case Else : Exit Do
                End Select
                Send(w)
            Loop
        Catch ex As Exception
            If Not TypeOf ex Is IOException Then Console.Error.WriteLine("connection: " & ex.ToString())
        Finally
            If Sess IsNot Nothing Then Sess.Dispose()
            Sock.Close()
        End Try
    End Sub

    Sub ReadFull(b As Byte(), off As Integer, n As Integer)
        While n > 0
            Dim k = Ns.Read(b, off, n)
            If k <= 0 Then Throw New IOException("closed")
            off += k : n -= k
        End While
    End Sub

    Function ReadMessage(ByRef typ As Integer, ByRef status As Integer) As Byte()
        Dim ms As New MemoryStream, h(7) As Byte, first = True
        Do
            Try
                ReadFull(h, 0, 8)
            Catch ex As IOException
                Return Nothing
            End Try
            If first Then typ = h(0) : status = h(1) : first = False
            Dim len = h(2) * 256 + h(3) - 8, d(len - 1) As Byte
            ReadFull(d, 0, len)
            ms.Write(d, 0, len)
            If (h(1) And 1) <> 0 Then Return ms.ToArray()
        Loop
    End Function

    Sub Send(w As TdsWriter)
        Dim data = w.M.ToArray(), off = 0, id = 1
        Do
            Dim n = Math.Min(4088, data.Length - off), last = off + n >= data.Length
            Dim p(n + 7) As Byte
            ' Every packet carries session id 51 on every connection, unlike SQL Server, which
            ' puts each session's own SPID there.
            p(0) = 4 : p(1) = If(last, 1, 0) : p(2) = CByte((n + 8) >> 8) : p(3) = CByte((n + 8) And 255) : p(5) = 51 : p(6) = CByte(id And 255)
            Array.Copy(data, off, p, 8, n)
            Ns.Write(p, 0, p.Length)
            off += n : id += 1
            If last Then Exit Do
        Loop
        Ns.Flush()
    End Sub

    Sub PreLogin(w As TdsWriter)
        ' options: VERSION(6 bytes), ENCRYPTION = NOT_SUP, INSTOPT, MARS off
        Dim opts = {({0, 6}), ({1, 1}), ({2, 1}), ({4, 1})}, off = opts.Length * 5 + 1
        For Each o In opts
            w.B(o(0)) : w.B(off >> 8) : w.B(off) : w.B(0) : w.B(o(1))
            off += o(1)
        Next
        w.B(&HFF)
        ' ENCRYPTION is answered 2 (not supported), so no TLS handshake ever follows, whereas SQL
        ' Server can negotiate encryption.
        w.Raw({11, 0, 0, 0, 0, 0}) : w.B(2) : w.B(0) : w.B(0)
    End Sub

    Function Login(m As Byte(), w As TdsWriter) As Boolean
        Dim str = Function(p As Integer) Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, p), BitConverter.ToUInt16(m, p + 2) * 2)
        Dim user = str(40), db = str(68), pw = m.Skip(BitConverter.ToUInt16(m, 44)).Take(BitConverter.ToUInt16(m, 46) * 2).ToArray()
        For i = 0 To pw.Length - 1
            Dim b = pw(i) Xor &HA5
            pw(i) = CByte(((b << 4) Or (b >> 4)) And &HFF)
        Next
        Dim packetSize = BitConverter.ToInt32(m, 8)
        If Not String.Equals(user, LoginName, StringComparison.OrdinalIgnoreCase) OrElse Encoding.Unicode.GetString(pw) <> LoginPwd Then
            w.Err(18456, 14, "Login failed for user '" & user & "'.") : w.Done(&HFD, 2, 0, 0) : Return False
        End If
        If db = "" Then db = "master"
        Dim file As String = Nothing
        If Not db.Equals("master", StringComparison.OrdinalIgnoreCase) Then
            file = DbFile(db)
            If file Is Nothing Then
                w.Err(4060, 11, "Cannot open database """ & db & """ requested by the login. The login failed.") : w.Done(&HFD, 2, 0, 0) : Return False
            End If
            db = Path.GetFileNameWithoutExtension(file)
        End If
        Sess = New SqlSession(file, db)
        w.EnvStr(1, db, "master")
        w.Env(7, TdsWriter.Collation, {})
        w.EnvStr(4, If(packetSize > 0, packetSize, 4096).ToString(), "4096")
        Dim a As New TdsWriter
        a.B(1) : a.Raw({&H74, 0, 0, 4}) : a.BVar("Microsoft SQL Server") : a.Raw({11, 0, 0, 0})
        w.Tok(&HAD, a)
        w.Done(&HFD, 0, 0, 0)
        Return True
    End Function

    Function SkipHeaders(m As Byte()) As Integer
        ' The ALL_HEADERS block is only measured and skipped, so any transaction descriptor in it
        ' is ignored. SQL Server uses that descriptor to tie the request to a transaction.
        If m.Length >= 4 Then Dim n = BitConverter.ToInt32(m, 0) : If n >= 4 AndAlso n <= m.Length AndAlso n <= 1024 Then Return n
        Return 0
    End Function

    Sub Batch(m As Byte(), w As TdsWriter)
        Dim h = SkipHeaders(m)
        Sess.Run(Encoding.Unicode.GetString(m, h, m.Length - h), Nothing, w, False)
    End Sub

    Sub Rpc(m As Byte(), w As TdsWriter)
        Dim r As New TdsReader(m, SkipHeaders(m)), nameLen = r.U16(), proc = ""
        ' Of the well-known procedure ids, only 10 (sp_executesql) is recognised. SQL Server also
        ' serves the others, such as sp_prepare and sp_execute.
        If nameLen = &HFFFF Then proc = If(r.U16() = 10, "sp_executesql", "?") Else proc = Encoding.Unicode.GetString(r.Bytes(nameLen * 2))
        r.U16()
        Dim vals As New List(Of Object), pars As New List(Of SqliteParameter)
        Try
            While r.Pos < m.Length AndAlso m(r.Pos) <> &HFF AndAlso m(r.Pos) <> &H80
                Dim name = r.BVar()
                r.U8()
                Dim v = r.Value()
                If vals.Count >= 2 AndAlso name <> "" Then pars.Add(New SqliteParameter(name, SqlSession.ToSqlite(v)))
                vals.Add(v)
            End While
        Catch ex As Exception
            w.Err(8000, 16, ex.Message) : w.Done(&HFE, 2, 0, 0) : Return
        End Try
        ' Every procedure other than sp_executesql gets error 2812 here, unlike SQL Server, which
        ' runs stored procedures by name.
        If Not proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) OrElse vals.Count = 0 Then
            w.Err(2812, 16, "Could not find stored procedure '" & proc & "'.") : w.Done(&HFE, 2, 0, 0) : Return
        End If
        Sess.Run(CStr(vals(0)), pars, w, True)
    End Sub

    Sub Tm(m As Byte(), w As TdsWriter)
        Dim r As New TdsReader(m, SkipHeaders(m)), req = r.U16()
        Try
            Select Case req
                Case 5
                    Sess.Exec("BEGIN")
                    Xact += 1
                    w.Env(8, BitConverter.GetBytes(Xact), {})
                Case 7, 8
                    Try
                        Sess.Exec(If(req = 7, "COMMIT", "ROLLBACK"))
                    Finally
                        w.Env(If(req = 7, 9, 10), {}, BitConverter.GetBytes(Xact))
                    End Try
                Case Else : Throw New NotSupportedException("transaction request " & req)
            End Select
            w.Done(&HFD, 0, 0, 0)
        Catch ex As Exception
            ' A failing ROLLBACK still ends with a success DONE and no error token, where SQL
            ' Server would return the error.
            If req = 8 Then w.Done(&HFD, 0, 0, 0) : Return
            w.Err(50000, 16, ex.Message) : w.Done(&HFD, 2, 0, 0)
        End Try
    End Sub
End Class
