' STAND-IN: this is not SQL Server. It speaks the part of TDS 7.4 that the program's
' System.Data.SqlClient uses (PRELOGIN, LOGIN7, SQL batches, RPC) and runs the work on SQLite.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>Un resultado: filas con columnas (Columnas no es Nothing) o solo una cuenta de filas.</summary>
Public Class Resultado
    Public Columnas As List(Of String)
    Public Tipos As List(Of String)
    Public Filas As New List(Of Object())
    Public Cuenta As Long
End Class

Public Module Tds

    Private ReadOnly COLACION() As Byte = {&H9, &H4, &HD0, &H0, &H34}
    Private Const TAM_PAQUETE As Integer = 4096

    Public Sub Atiende(ByVal puerto As Integer)
        Dim escucha As New TcpListener(IPAddress.Loopback, puerto)
        escucha.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & puerto)
        While True
            Dim cliente As TcpClient = escucha.AcceptTcpClient()
            Dim hilo As New Threading.Thread(Sub() Sesion(cliente))
            hilo.IsBackground = True
            hilo.Start()
        End While
    End Sub

    Private Sub Sesion(ByVal cliente As TcpClient)
        Try
            Using cliente
                Dim red As NetworkStream = cliente.GetStream()
                While True
                    Dim tipo As Byte
                    Dim datos As Byte() = LeeMensaje(red, tipo)
                    If datos Is Nothing Then Exit While
                    ' A transaction manager request (type 14) or any other type not listed gets no
                    ' reply in this stub, while SQL Server answers it, so a client that begins a
                    ' transaction through SqlClient waits without an answer.
                    Select Case tipo
                        Case &H12 : Envia(red, RespuestaPrelogin())
                        ' Any LOGIN7 is accepted without reading its user name, password or
                        ' database, and the reply always names Meztli as the current database,
                        ' unlike SQL Server, which rejects a login it cannot verify and switches
                        ' to the database the login asks for.
                        Case &H10 : Envia(red, RespuestaLogin())
                        Case &H1 : Envia(red, Responde(Function() Procedimientos.Ejecuta(Lote(datos), New Dictionary(Of String, Object)), False))
                        Case &H3 : Envia(red, Rpc(datos))
                        Case &H6 : Envia(red, Done(&HFD, &H20, 0))
                    End Select
                End While
            End Using
        Catch ex As IOException
        Catch ex As SocketException
        End Try
    End Sub

    Private Function LeeMensaje(ByVal red As Stream, ByRef tipo As Byte) As Byte()
        Dim mensaje As New MemoryStream
        Do
            Dim cabecera As Byte() = LeeExacto(red, 8)
            If cabecera Is Nothing Then Return Nothing
            tipo = cabecera(0)
            Dim largo As Integer = (CInt(cabecera(2)) << 8) Or cabecera(3)
            Dim cuerpo As Byte() = LeeExacto(red, largo - 8)
            If cuerpo Is Nothing Then Return Nothing
            mensaje.Write(cuerpo, 0, cuerpo.Length)
            If (cabecera(1) And 1) = 1 Then Return mensaje.ToArray()
        Loop
    End Function

    Private Function LeeExacto(ByVal red As Stream, ByVal n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Dim leidos As Integer = 0
        While leidos < n
            Dim r As Integer = red.Read(b, leidos, n - leidos)
            If r <= 0 Then Return Nothing
            leidos += r
        End While
        Return b
    End Function

    Private Sub Envia(ByVal red As Stream, ByVal datos As Byte())
        Dim pos As Integer = 0
        Dim id As Byte = 1
        Do
            Dim n As Integer = Math.Min(TAM_PAQUETE - 8, datos.Length - pos)
            Dim ultimo As Boolean = pos + n >= datos.Length
            Dim cabecera() As Byte = {4, If(ultimo, CByte(1), CByte(0)), CByte((n + 8) >> 8), CByte((n + 8) And &HFF), 0, 0, id, 0}
            red.Write(cabecera, 0, 8)
            red.Write(datos, pos, n)
            pos += n
            id = CByte((id + 1) Mod 256)
            If ultimo Then Exit Do
        Loop
        red.Flush()
    End Sub

    Private Function RespuestaPrelogin() As Byte()
        ' VERSION, ENCRYPTION (2 = no soportado), INSTOPT, MARS y terminador.
        Dim s As New MemoryStream
        Dim opciones()() As Byte = {New Byte() {0, 15, 0, 7, &HD0, 0, 0}, New Byte() {1, 2}, New Byte() {2, 0}, New Byte() {4, 0}}
        Dim desplazamiento As Integer = opciones.Length * 5 + 1
        For Each o As Byte() In opciones
            s.Write(New Byte() {o(0), CByte(desplazamiento >> 8), CByte(desplazamiento And &HFF), 0, CByte(o.Length - 1)}, 0, 5)
            desplazamiento += o.Length - 1
        Next
        s.WriteByte(&HFF)
        For Each o As Byte() In opciones
            s.Write(o, 1, o.Length - 1)
        Next
        Return s.ToArray()
    End Function

    Private Function RespuestaLogin() As Byte()
        Dim s As New MemoryStream
        EnvChange(s, 1, BVarChar("Meztli"), BVarChar("master"))
        ' The same fixed collation is reported here for the database and for every text column,
        ' unlike SQL Server, where the collation follows the server, database and column settings.
        EnvChange(s, 7, New Byte() {5}.Concat(COLACION).ToArray(), New Byte() {0})
        EnvChange(s, 4, BVarChar(CStr(TAM_PAQUETE)), BVarChar(CStr(TAM_PAQUETE)))
        Dim ack As New MemoryStream
        ack.Write(New Byte() {1, &H74, 0, 0, 4}, 0, 5)
        Dim nombre As Byte() = BVarChar("SQL Server stand-in")
        ack.Write(nombre, 0, nombre.Length)
        ack.Write(New Byte() {15, 0, 7, &HD0}, 0, 4)
        s.WriteByte(&HAD)
        Escribe(s, BitConverter.GetBytes(CUShort(ack.Length)))
        Escribe(s, ack.ToArray())
        Escribe(s, Done(&HFD, 0, 0))
        Return s.ToArray()
    End Function

    Private Sub EnvChange(ByVal s As Stream, ByVal tipo As Byte, ByVal nuevo As Byte(), ByVal viejo As Byte())
        s.WriteByte(&HE3)
        Escribe(s, BitConverter.GetBytes(CUShort(1 + nuevo.Length + viejo.Length)))
        s.WriteByte(tipo)
        Escribe(s, nuevo)
        Escribe(s, viejo)
    End Sub

    Private Function BVarChar(ByVal texto As String) As Byte()
        Return New Byte() {CByte(texto.Length)}.Concat(Encoding.Unicode.GetBytes(texto)).ToArray()
    End Function

    Private Sub Escribe(ByVal s As Stream, ByVal b As Byte())
        s.Write(b, 0, b.Length)
    End Sub

    Private Function Done(ByVal token As Byte, ByVal estado As Integer, ByVal cuenta As Long) As Byte()
        Dim b(12) As Byte
        b(0) = token
        BitConverter.GetBytes(CUShort(estado)).CopyTo(b, 1)
        BitConverter.GetBytes(cuenta).CopyTo(b, 5)
        Return b
    End Function

    ''' <summary>Texto de un SQL batch: tras ALL_HEADERS, UTF-16.</summary>
    Private Function Lote(ByVal datos As Byte()) As String
        Dim cabeceras As Integer = BitConverter.ToInt32(datos, 0)
        Return Encoding.Unicode.GetString(datos, cabeceras, datos.Length - cabeceras)
    End Function

    Private Function Rpc(ByVal datos As Byte()) As Byte()
        Dim r As New BinaryReader(New MemoryStream(datos), Encoding.Unicode)
        r.BaseStream.Position = r.ReadInt32()
        Dim largo As UShort = r.ReadUInt16()
        Dim nombre As String
        If largo = &HFFFF Then
            nombre = If(r.ReadUInt16() = 10, "sp_executesql", "proc")
        Else
            nombre = Encoding.Unicode.GetString(r.ReadBytes(largo * 2))
        End If
        r.ReadUInt16()
        Dim parametros As New List(Of KeyValuePair(Of String, Object))
        While r.BaseStream.Position < r.BaseStream.Length
            Dim n As Byte = r.ReadByte()
            Dim nombre_p As String = Encoding.Unicode.GetString(r.ReadBytes(n * 2))
            r.ReadByte()
            parametros.Add(New KeyValuePair(Of String, Object)(nombre_p, LeeValor(r)))
        End While
        nombre = nombre.Replace("[", "").Replace("]", "")
        nombre = nombre.Substring(nombre.LastIndexOf("."c) + 1)
        Return Responde(Function()
                            If nombre = "sp_executesql" Then
                                Dim valores As New Dictionary(Of String, Object)
                                For Each p In parametros.Skip(2)
                                    valores(p.Key) = p.Value
                                Next
                                Return Procedimientos.Ejecuta(CStr(parametros(0).Value), valores)
                            End If
                            Return Procedimientos.Procedimiento(nombre, parametros.ToDictionary(Function(p) p.Key, Function(p) p.Value))
                        End Function, True)
    End Function

    ''' <summary>Lee TYPE_INFO y el valor de un parámetro RPC.</summary>
    Private Function LeeValor(ByVal r As BinaryReader) As Object
        Dim tipo As Byte = r.ReadByte()
        Select Case tipo
            Case &H26, &H68, &H6D, &H6F ' INTN, BITN, FLTN, DATETIMN
                r.ReadByte()
                Dim n As Byte = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Dim b As Byte() = r.ReadBytes(n)
                Select Case tipo
                    Case &H68 : Return CLng(b(0))
                    Case &H6D : Return If(n = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
                    Case &H6F
                        Dim dias As Integer = If(n = 4, BitConverter.ToUInt16(b, 0), BitConverter.ToInt32(b, 0))
                        Dim fracciones As Long = If(n = 4, BitConverter.ToUInt16(b, 2) * 18000L, BitConverter.ToUInt32(b, 4))
                        Return Fecha(New DateTime(1900, 1, 1).AddDays(dias).AddMilliseconds(fracciones * 10 / 3))
                End Select
                Dim v As Long = 0
                For i As Integer = n - 1 To 0 Step -1
                    v = (v << 8) Or b(i)
                Next
                If n < 8 AndAlso (b(n - 1) And &H80) <> 0 Then v -= 1L << (8 * n)
                Return v
            Case &H6A, &H6C ' DECIMALN, NUMERICN
                r.ReadByte()
                r.ReadByte()
                Dim escala As Byte = r.ReadByte()
                Dim n As Byte = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Dim signo As Byte = r.ReadByte()
                Dim b As Byte() = r.ReadBytes(n - 1)
                Dim v As Decimal = 0
                For i As Integer = b.Length - 1 To 0 Step -1
                    v = v * 256 + b(i)
                Next
                v = v / CDec(Math.Pow(10, escala))
                If signo = 0 Then v = -v
                If escala = 0 Then Return CLng(v)
                Return CDbl(v)
            Case &H2A ' DATETIME2N
                Dim escala As Byte = r.ReadByte()
                Dim n As Byte = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Dim b As Byte() = r.ReadBytes(n)
                Dim tiempo As Long = 0
                For i As Integer = n - 4 To 0 Step -1
                    tiempo = (tiempo << 8) Or b(i)
                Next
                Dim dias As Integer = b(n - 3) Or (CInt(b(n - 2)) << 8) Or (CInt(b(n - 1)) << 16)
                Return Fecha(New DateTime(1, 1, 1).AddDays(dias).AddTicks(CLng(tiempo * Math.Pow(10, 7 - escala))))
            Case &HA7, &HAF, &HE7, &HEF, &HA5, &HAD ' (N)(VAR)CHAR, (VAR)BINARY
                Dim maximo As UShort = r.ReadUInt16()
                If tipo <> &HA5 AndAlso tipo <> &HAD Then r.ReadBytes(5)
                Dim b As Byte()
                If maximo = &HFFFF Then
                    b = LeePlp(r)
                Else
                    Dim n As UShort = r.ReadUInt16()
                    b = If(n = &HFFFF, Nothing, r.ReadBytes(n))
                End If
                If b Is Nothing Then Return DBNull.Value
                If tipo = &HE7 OrElse tipo = &HEF Then Return Encoding.Unicode.GetString(b)
                If tipo = &HA7 OrElse tipo = &HAF Then Return Encoding.Latin1.GetString(b)
                Return b
        End Select
        Throw New NotSupportedException("Tipo TDS no soportado: " & tipo)
    End Function

    Private Function LeePlp(ByVal r As BinaryReader) As Byte()
        If r.ReadUInt64() = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
        Dim s As New MemoryStream
        Do
            Dim n As Integer = r.ReadInt32()
            If n = 0 Then Return s.ToArray()
            Escribe(s, r.ReadBytes(n))
        Loop
    End Function

    Private Function Fecha(ByVal d As DateTime) As String
        Return d.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Tokens de la respuesta: por resultado COLMETADATA, ROW y DONE(INPROC); un error da ERROR.</summary>
    Private Function Responde(ByVal trabajo As Func(Of List(Of Resultado)), ByVal es_rpc As Boolean) As Byte()
        Dim s As New MemoryStream
        Try
            Dim resultados As List(Of Resultado) = trabajo()
            For i As Integer = 0 To resultados.Count - 1
                Dim res As Resultado = resultados(i)
                Dim estado As Integer = &H10
                If i < resultados.Count - 1 OrElse es_rpc Then estado = estado Or 1
                If res.Columnas IsNot Nothing Then
                    Metadatos(s, res)
                    For Each fila As Object() In res.Filas
                        s.WriteByte(&HD1)
                        For c As Integer = 0 To fila.Length - 1
                            Valor(s, res.Tipos(c), fila(c))
                        Next
                    Next
                    Escribe(s, Done(If(es_rpc, &HFF, &HFD), estado, res.Filas.Count))
                Else
                    Escribe(s, Done(If(es_rpc, &HFF, &HFD), estado, res.Cuenta))
                End If
            Next
            If es_rpc Then
                s.WriteByte(&H79)
                ' The RETURNSTATUS token always carries 0 whatever the procedure did, unlike SQL
                ' Server, which sends the value of the procedure's RETURN; the procedures here
                ' give their state only as a one-column result set.
                Escribe(s, BitConverter.GetBytes(0))
                Escribe(s, Done(&HFE, 0, 0))
            ElseIf resultados.Count = 0 Then
                Escribe(s, Done(&HFD, 0, 0))
            End If
        Catch ex As Exception
            Console.WriteLine("error: " & ex.Message)
            s.SetLength(0)
            Dim texto As Byte() = Encoding.Unicode.GetBytes(ex.Message)
            Dim servidor As Byte() = BVarChar("standin")
            s.WriteByte(&HAA)
            Escribe(s, BitConverter.GetBytes(CUShort(4 + 1 + 1 + 2 + texto.Length + servidor.Length + 1 + 4)))
            ' Every failure goes out as error number 50000, state 1 and severity 16 with the
            ' exception's message, unlike SQL Server, which sends the number, state and severity
            ' of the actual error, so code that branches on SqlException.Number only ever sees
            ' 50000.
            Escribe(s, BitConverter.GetBytes(50000))
            s.WriteByte(1)
            s.WriteByte(16)
            Escribe(s, BitConverter.GetBytes(CUShort(texto.Length \ 2)))
            Escribe(s, texto)
            Escribe(s, servidor)
            s.WriteByte(0)
            Escribe(s, BitConverter.GetBytes(1))
            Escribe(s, Done(If(es_rpc, &HFE, &HFD), 2, 0))
        End Try
        Return s.ToArray()
    End Function

    Private Sub Metadatos(ByVal s As Stream, ByVal res As Resultado)
        s.WriteByte(&H81)
        Escribe(s, BitConverter.GetBytes(CUShort(res.Columnas.Count)))
        For c As Integer = 0 To res.Columnas.Count - 1
            Escribe(s, BitConverter.GetBytes(0))
            Escribe(s, BitConverter.GetBytes(CUShort(1)))
            Select Case res.Tipos(c)
                Case "int" : Escribe(s, New Byte() {&H26, 4})
                Case "bit" : Escribe(s, New Byte() {&H68, 1})
                Case "float" : Escribe(s, New Byte() {&H6D, 8})
                Case "datetime" : Escribe(s, New Byte() {&H6F, 8})
                Case "binary" : Escribe(s, New Byte() {&HA5, &H40, &H1F})
                Case Else
                    Escribe(s, New Byte() {&HE7, &H40, &H1F})
                    Escribe(s, COLACION)
            End Select
            Escribe(s, BVarChar(res.Columnas(c)))
        Next
    End Sub

    Private Sub Valor(ByVal s As Stream, ByVal tipo As String, ByVal v As Object)
        Dim nulo As Boolean = v Is Nothing OrElse TypeOf v Is DBNull
        Select Case tipo
            Case "int"
                If nulo Then s.WriteByte(0) Else s.WriteByte(4) : Escribe(s, BitConverter.GetBytes(CInt(v)))
            Case "bit"
                If nulo Then s.WriteByte(0) Else s.WriteByte(1) : s.WriteByte(If(CLng(v) <> 0, CByte(1), CByte(0)))
            Case "float"
                If nulo Then s.WriteByte(0) Else s.WriteByte(8) : Escribe(s, BitConverter.GetBytes(CDbl(v)))
            Case "datetime"
                If nulo Then
                    s.WriteByte(0)
                Else
                    Dim d As DateTime = DateTime.Parse(CStr(v), Globalization.CultureInfo.InvariantCulture)
                    s.WriteByte(8)
                    Escribe(s, BitConverter.GetBytes(CInt((d.Date - New DateTime(1900, 1, 1)).TotalDays)))
                    Escribe(s, BitConverter.GetBytes(CUInt(d.TimeOfDay.TotalMilliseconds * 3 / 10)))
                End If
            Case Else
                If nulo Then
                    Escribe(s, BitConverter.GetBytes(CUShort(&HFFFF)))
                Else
                    Dim b As Byte() = If(tipo = "binary", CType(v, Byte()), Encoding.Unicode.GetBytes(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))
                    ' Text and binary values longer than 8000 bytes, which is 4000 UTF-16
                    ' characters, are cut without notice, unlike SQL Server, which sends long
                    ' values in max-typed columns whole.
                    Escribe(s, BitConverter.GetBytes(CUShort(Math.Min(b.Length, 8000))))
                    s.Write(b, 0, Math.Min(b.Length, 8000))
                End If
        End Select
    End Sub

End Module
