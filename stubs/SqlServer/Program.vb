' Sustituto de SQL Server para correr y probar el sitio en esta máquina; no es SQL Server.
' Escucha en 127.0.0.1:1433, habla la parte de TDS 7.4 que envía el SqlClient de Mono y pasa el
' SQL a SQLite, una base en memoria por catálogo. Uso: SqlServer schema.sql [datos.sql ...]
' schema.sql crea cada catálogo la primera vez que se usa; los demás scripts se corren al inicio.
Module Program
    Private modelo As String
    Private ReadOnly catalogos As New Dictionary(Of String, SqliteConnection)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly procedimientos As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly collation As Byte() = {&H9, &H4, &HD0, 0, &H34} ' SQL_Latin1_General_CP1_CI_AS

    Class Resultado
        Public Columnas As New List(Of String)
        Public Filas As New List(Of Object())
    End Class

    Sub Main(args As String())
        modelo = IO.File.ReadAllText(args(0))
        For Each script In args.Skip(1)
            Ejecutar(IO.File.ReadAllText(script), "master", Nothing)
        Next
        Dim oyente As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 1433)
        oyente.Start()
        Console.WriteLine("Sustituto de SQL Server en 127.0.0.1:1433")
        Do
            Dim cliente = oyente.AcceptTcpClient()
            Dim hilo As New Threading.Thread(Sub() Atender(cliente)) With {.IsBackground = True}
            hilo.Start()
        Loop
    End Sub

    ''' <summary>
    ''' Corre los lotes del texto, separados por GO, y devuelve sus conjuntos de resultados. USE cambia
    ''' el catálogo; CREATE PROCEDURE guarda el cuerpo, que corre cuando un lote nombra el procedimiento.
    ''' </summary>
    Function Ejecutar(sql As String, ByRef catalogo As String, parametros As Dictionary(Of String, Object)) As List(Of Resultado)
        Dim resultados As New List(Of Resultado)
        sql = Regex.Replace(sql, "^\s*--.*$", "", RegexOptions.Multiline)
        For Each lote In Regex.Split(sql, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
            Dim m = Regex.Match(lote, "^\s*USE\s+\[?(\w+)\]?\s*;?\s*$", RegexOptions.IgnoreCase)
            ' Any catalog name is accepted. Abrir then creates a new one from the schema, while
            ' SQL Server fails on a USE of a database that does not exist.
            If m.Success Then catalogo = m.Groups(1).Value : Continue For
            Dim cn = Abrir(catalogo)
            m = Regex.Match(lote, "^\s*CREATE\s+PROC(EDURE)?\s+(\w+)\s+AS\s(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            ' The procedure takes no parameters. Creating it again silently replaces the body,
            ' where SQL Server reports that the object already exists.
            If m.Success Then procedimientos(catalogo & "." & m.Groups(2).Value) = m.Groups(3).Value : Continue For
            m = Regex.Match(lote, "^\s*(EXEC(UTE)?\s+)?(\w+)\s*;?\s*$", RegexOptions.IgnoreCase)
            Dim cuerpo As String = Nothing
            If m.Success AndAlso procedimientos.TryGetValue(catalogo & "." & m.Groups(3).Value, cuerpo) Then lote = cuerpo
            If lote.Trim = "" Then Continue For
            Using cmd = cn.CreateCommand()
                ' T-SQL une cadenas con +, SQLite con ||: un + junto a un literal de cadena pasa a ser ||.
                Dim partes = Regex.Split(lote, "('(?:[^']|'')*')")
                For i = 0 To partes.Length - 1 Step 2
                    partes(i) = Regex.Replace(partes(i), "^\s*\+|\+\s*$", "||")
                Next
                cmd.CommandText = String.Concat(partes)
                If parametros IsNot Nothing Then
                    For Each p In parametros
                        cmd.Parameters.AddWithValue(p.Key, p.Value)
                    Next
                End If
                Using lector = cmd.ExecuteReader()
                    Do
                        If lector.FieldCount = 0 Then Continue Do
                        Dim r As New Resultado
                        For i = 0 To lector.FieldCount - 1
                            r.Columnas.Add(lector.GetName(i))
                        Next
                        While lector.Read()
                            Dim fila(lector.FieldCount - 1) As Object
                            lector.GetValues(fila)
                            r.Filas.Add(fila)
                        End While
                        resultados.Add(r)
                    Loop While lector.NextResult()
                End Using
            End Using
        Next
        Return resultados
    End Function

    ''' <summary>La base del catálogo; la primera vez se crea en memoria con el script modelo.</summary>
    Function Abrir(catalogo As String) As SqliteConnection
        If Not catalogos.ContainsKey(catalogo) Then
            Dim cn As New SqliteConnection("Data Source=:memory:")
            cn.Open()
            ' lower() de SQLite sólo cambia letras ASCII; el de SQL Server también las acentuadas.
            cn.CreateFunction("lower", Function(s As String) s?.ToLowerInvariant())
            catalogos(catalogo) = cn
            Ejecutar(modelo, catalogo, Nothing)
        End If
        Return catalogos(catalogo)
    End Function

    Sub Atender(cliente As Net.Sockets.TcpClient)
        Dim red = cliente.GetStream()
        Dim catalogo = "master"
        Try
            Do
                Dim tipo As Byte
                Dim d = LeerMensaje(red, tipo)
                Dim w As New IO.BinaryWriter(New IO.MemoryStream)
                Select Case tipo
                    Case &H12 ' PRELOGIN: VERSION, ENCRYPTION = no soportado, INSTOPT, MARS
                        w.Write(New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF, 16, 0, 0, 0, 0, 0, 2, 0, 0})
                    Case &H10 ' LOGIN7: el catálogo es la base de datos pedida
                        ' The user name and password are never read, so every login succeeds.
                        Dim nombre = Text.Encoding.Unicode.GetString(d, BitConverter.ToUInt16(d, 68), BitConverter.ToUInt16(d, 70) * 2)
                        If nombre <> "" Then catalogo = nombre
                        Token(w, &HE3, Sub(t)
                                           t.Write(CByte(1)) : Cadena(t, catalogo) : Cadena(t, "master")
                                       End Sub)
                        Token(w, &HE3, Sub(t) t.Write(New Byte() {7, 5}.Concat(collation).Append(0).ToArray()))
                        Token(w, &HAD, Sub(t)
                                           t.Write(New Byte() {1, &H74, 0, 0, 4}) : Cadena(t, "Microsoft SQL Server") : t.Write(New Byte() {16, 0, 0, 0})
                                       End Sub)
                        Fin(w, 0, 0)
                    Case &H1, &H3 ' SQL batch, o RPC de sp_executesql
                        Try
                            Dim p = BitConverter.ToInt32(d, 0) ' ALL_HEADERS
                            Dim sql As String, parametros As New Dictionary(Of String, Object)
                            If tipo = &H1 Then
                                sql = Text.Encoding.Unicode.GetString(d, p, d.Length - p)
                            Else
                                Dim largo = BitConverter.ToUInt16(d, p)
                                p += If(largo = &HFFFF, 4, 2 + largo * 2) + 2
                                Dim valores As New List(Of KeyValuePair(Of String, Object))
                                While p < d.Length
                                    Dim clave = Text.Encoding.Unicode.GetString(d, p + 1, d(p) * 2)
                                    p += 1 + d(p) * 2 + 1
                                    Dim tipoDato = d(p)
                                    ' Only NVARCHAR (0xE7) and VARCHAR (0xA7) parameters are read.
                                    ' Any other type becomes an error. Values go to SQLite as
                                    ' strings, or as DBNull for null.
                                    If tipoDato <> &HE7 AndAlso tipoDato <> &HA7 Then Throw New NotSupportedException("Tipo de parámetro no soportado: " & tipoDato)
                                    Dim bytes = BitConverter.ToUInt16(d, p + 8)
                                    Dim valor As Object = DBNull.Value
                                    If bytes <> &HFFFF Then valor = If(tipoDato = &HE7, Text.Encoding.Unicode, Text.Encoding.Latin1).GetString(d, p + 10, bytes) Else bytes = 0
                                    valores.Add(New KeyValuePair(Of String, Object)(clave, valor))
                                    p += 10 + bytes
                                End While
                                sql = valores(0).Value ' @stmt; valores(1) es @params, la declaración
                                For Each v In valores.Skip(2)
                                    parametros(v.Key) = v.Value
                                Next
                            End If
                            Dim resultados As List(Of Resultado)
                            SyncLock catalogos
                                resultados = Ejecutar(sql, catalogo, parametros)
                            End SyncLock
                            For Each r In resultados
                                Filas(w, r)
                            Next
                            Fin(w, 0, 0)
                        Catch ex As Exception
                            Token(w, &HAA, Sub(t)
                                               ' Every error goes back as number 50000 with
                                               ' severity 16 and the exception's text, not the
                                               ' specific numbers SQL Server uses.
                                               t.Write(50000) : t.Write(New Byte() {1, 16})
                                               t.Write(CUShort(ex.Message.Length)) : t.Write(Text.Encoding.Unicode.GetBytes(ex.Message))
                                               Cadena(t, "SqlServer") : Cadena(t, "") : t.Write(1)
                                           End Sub)
                            Fin(w, 2, 0)
                        End Try
                    Case Else
                        ' Other requests, such as an attention, get no reply at all, while SQL
                        ' Server acknowledges them.
                        Continue Do
                End Select
                Enviar(red, CType(w.BaseStream, IO.MemoryStream).ToArray())
            Loop
        Catch ex As IO.IOException
        End Try
        cliente.Close()
    End Sub

    ''' <summary>COLMETADATA, un ROW por fila y DONE: enteros como BIGINT y lo demás como NVARCHAR.</summary>
    Sub Filas(w As IO.BinaryWriter, r As Resultado)
        ' Column types come from the values returned, not from declared types. A column is BIGINT
        ' only if each value is Long or null. With no rows, All is true, so every column is sent
        ' as BIGINT.
        Dim enteros = Enumerable.Range(0, r.Columnas.Count).Select(Function(i) r.Filas.All(Function(f) TypeOf f(i) Is Long OrElse f(i) Is DBNull.Value)).ToArray()
        w.Write(CByte(&H81)) : w.Write(CUShort(r.Columnas.Count))
        For i = 0 To r.Columnas.Count - 1
            w.Write(0) : w.Write(CUShort(1))
            If enteros(i) Then w.Write(New Byte() {&H26, 8}) Else w.Write(New Byte() {&HE7, &H40, &H1F}.Concat(collation).ToArray())
            Cadena(w, r.Columnas(i))
        Next
        For Each fila In r.Filas
            w.Write(CByte(&HD1))
            For i = 0 To fila.Length - 1
                If fila(i) Is DBNull.Value Then
                    If enteros(i) Then w.Write(CByte(0)) Else w.Write(CUShort(&HFFFF))
                ElseIf enteros(i) Then
                    w.Write(CByte(8)) : w.Write(CLng(fila(i)))
                Else
                    Dim texto = Text.Encoding.Unicode.GetBytes(Convert.ToString(fila(i)))
                    w.Write(CUShort(texto.Length)) : w.Write(texto)
                End If
            Next
        Next
        Fin(w, &H11, r.Filas.Count)
    End Sub

    Sub Fin(w As IO.BinaryWriter, estado As UShort, filas As Long)
        w.Write(CByte(&HFD)) : w.Write(estado) : w.Write(CUShort(&HC1)) : w.Write(filas)
    End Sub

    Sub Token(w As IO.BinaryWriter, tipo As Byte, cuerpo As Action(Of IO.BinaryWriter))
        Dim t As New IO.BinaryWriter(New IO.MemoryStream)
        cuerpo(t)
        Dim bytes = CType(t.BaseStream, IO.MemoryStream).ToArray()
        w.Write(tipo) : w.Write(CUShort(bytes.Length)) : w.Write(bytes)
    End Sub

    ''' <summary>B_VARCHAR: largo en caracteres en un byte y el texto en UTF-16.</summary>
    Sub Cadena(w As IO.BinaryWriter, s As String)
        w.Write(CByte(s.Length)) : w.Write(Text.Encoding.Unicode.GetBytes(s))
    End Sub

    Function LeerMensaje(red As IO.Stream, ByRef tipo As Byte) As Byte()
        Dim mensaje As New IO.MemoryStream
        Dim cabecera(7) As Byte
        Do
            red.ReadExactly(cabecera)
            tipo = cabecera(0)
            Dim cuerpo(cabecera(2) * 256 + cabecera(3) - 9) As Byte
            red.ReadExactly(cuerpo)
            mensaje.Write(cuerpo)
        Loop Until (cabecera(1) And 1) = 1
        Return mensaje.ToArray()
    End Function

    ''' <summary>Envía la respuesta en paquetes de 4096 bytes como mucho, el tamaño del inicio de sesión.</summary>
    Sub Enviar(red As IO.Stream, datos As Byte())
        Dim posicion = 0
        Do
            Dim n = Math.Min(4088, datos.Length - posicion)
            Dim ultimo = posicion + n = datos.Length
            red.Write(New Byte() {4, If(ultimo, 1, 0), (n + 8) >> 8, (n + 8) And 255, 0, 0, 1, 0})
            red.Write(datos, posicion, n)
            posicion += n
        Loop Until posicion = datos.Length
    End Sub
End Module
