' Stand-in for SQL Server, which can't be had here. It answers the TDS protocol on the address and
' port of Web.config's ConStringSql and hands every statement to SQLite, in a database file that it
' creates from the schema when the file is absent. It accepts any login: sign-in is not rebuilt.
' Usage: SqlServer <Web.config> <schema.sql> <database file>
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

''' <summary>
''' Serves each TDS connection on its own thread and turns SQL batches and sp_executesql calls into
''' commands on one shared SQLite connection, which a lock lets run only one at a time. Unlike SQL
''' Server, it sends every result column either as bigint, when each value in it is an integer or
''' null, or else as nvarchar(max) text, and a column is text when there are no rows. It reports
''' every failure as error 50000, class 16, with SQLite's message. It rewrites only a leading SELECT
''' TOP n, to LIMIT, reads only integer and nvarchar parameters, and answers any other message type
''' with a bare DONE token.
''' </summary>
Module SqlServer
    ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Dim Db As SqliteConnection

    Sub Main(args As String())
        Dim address = Regex.Match(File.ReadAllText(args(0)), "Data Source=([^,;""]+),(\d+)")
        Dim isNew = Not File.Exists(args(2))
        Db = New SqliteConnection("Data Source=" & args(2))
        Db.Open()
        If isNew Then
            ' SQLite's integer primary key numbers rows as IDENTITY does.
            Dim schema = Regex.Replace(File.ReadAllText(args(1)), "int\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)", "INTEGER", RegexOptions.IgnoreCase)
            Using cmd As New SqliteCommand(schema, Db)
                cmd.ExecuteNonQuery()
            End Using
        End If
        Dim listener As New TcpListener(IPAddress.Parse(address.Groups(1).Value), CInt(address.Groups(2).Value))
        listener.Start()
        Do
            Dim client = listener.AcceptTcpClient()
            Call New Threading.Thread(Sub() Serve(client)) With {.IsBackground = True}.Start()
        Loop
    End Sub

    Sub Serve(client As TcpClient)
        Using client
            Dim s = client.GetStream()
            Try
                Do
                    Dim type As Byte
                    Dim m = ReadMessage(s, type)
                    Dim r As New MemoryStream
                    Select Case type
                        Case &H12 ' PRELOGIN: version, and encryption not supported
                            r.Write(New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 16, 0, 0, 0, 0, 0, 2})
                        Case &H10 ' LOGIN7
                            r.WriteByte(&HE3) : W(r, 8, 2) : r.WriteByte(7) : r.WriteByte(5) : r.Write(Collation) : r.WriteByte(0)
                            Dim name = Encoding.Unicode.GetBytes("SqlServer")
                            r.WriteByte(&HAD) : W(r, 10 + name.Length, 2) : r.WriteByte(1) : r.Write(New Byte() {&H74, 0, 0, 4})
                            r.WriteByte(name.Length \ 2) : r.Write(name) : W(r, &H10000000, 4)
                            Done(r, 0, 0, 0)
                        Case &H1 ' SQL batch
                            Dim p = BitConverter.ToInt32(m, 0)
                            Run(r, Encoding.Unicode.GetString(m, p, m.Length - p), New List(Of String), New List(Of Object))
                        Case &H3 ' RPC: sp_executesql with the statement, the declarations, then the named values
                            Dim names As New List(Of String), values As New List(Of Object)
                            Dim p = BitConverter.ToInt32(m, 0) + 6
                            While p < m.Length
                                names.Add(Encoding.Unicode.GetString(m, p + 1, m(p) * 2))
                                p += m(p) * 2 + 2
                                values.Add(ReadValue(m, p))
                            End While
                            Run(r, values(0), names.Skip(2).ToList(), values.Skip(2).ToList())
                        Case Else
                            Done(r, 0, 0, 0)
                    End Select
                    Send(s, r.ToArray())
                Loop
            Catch ex As IOException
            End Try
        End Using
    End Sub

    Function ReadMessage(s As Stream, ByRef type As Byte) As Byte()
        Dim m As New MemoryStream, header(7) As Byte
        Do
            s.ReadExactly(header)
            type = header(0)
            Dim body(header(2) * 256 + header(3) - 9) As Byte
            s.ReadExactly(body)
            m.Write(body)
        Loop Until (header(1) And 1) = 1
        Return m.ToArray()
    End Function

    Function ReadValue(m As Byte(), ByRef p As Integer) As Object
        Dim type = m(p)
        If type = &H26 Then ' INTN
            Dim size = m(p + 2)
            p += 3 + size
            Return If(size = 0, DBNull.Value, If(size = 8, BitConverter.ToInt64(m, p - 8), CObj(BitConverter.ToInt32(m, p - 4))))
        End If
        If type <> &HE7 Then Throw New NotSupportedException("Parameter type " & type & " is not supported.")
        Dim maxLength = BitConverter.ToUInt16(m, p + 1)
        p += 8
        If maxLength <> &HFFFF Then
            Dim length = BitConverter.ToUInt16(m, p)
            p += 2
            If length = &HFFFF Then Return DBNull.Value
            p += length
            Return Encoding.Unicode.GetString(m, p - length, length)
        End If
        ' PLP: a total length (all ones for NULL), then chunks until one of length 0
        Dim total = BitConverter.ToInt64(m, p)
        p += 8
        If total = -1 Then Return DBNull.Value
        Dim text As New StringBuilder
        Do
            Dim chunk = BitConverter.ToInt32(m, p)
            p += 4 + chunk
            If chunk = 0 Then Return text.ToString()
            text.Append(Encoding.Unicode.GetString(m, p - chunk, chunk))
        Loop
    End Function

    Sub Run(r As MemoryStream, sql As String, names As List(Of String), values As List(Of Object))
        sql = Regex.Replace(sql, "^\s*SELECT\s+TOP\s+(\d+)\s+(.*?)[\s;]*$", "SELECT $2 LIMIT $1", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Try
            SyncLock Db
                Using cmd As New SqliteCommand(sql, Db)
                    For i = 0 To names.Count - 1
                        cmd.Parameters.AddWithValue(names(i), values(i))
                    Next
                    Using reader = cmd.ExecuteReader()
                        If reader.FieldCount = 0 Then
                            Done(r, &H10, 0, reader.RecordsAffected)
                            Return
                        End If
                        Dim rows As New List(Of Object())
                        While reader.Read()
                            Dim row(reader.FieldCount - 1) As Object
                            reader.GetValues(row)
                            rows.Add(row)
                        End While
                        ' A column is an integer when its values are; otherwise, and with no rows, text.
                        Dim isInt(reader.FieldCount - 1) As Boolean
                        r.WriteByte(&H81) : W(r, reader.FieldCount, 2)
                        For c = 0 To reader.FieldCount - 1
                            Dim column = c
                            isInt(c) = rows.Count > 0 AndAlso rows.All(Function(row) TypeOf row(column) Is Long OrElse TypeOf row(column) Is DBNull)
                            W(r, 0, 4) : W(r, 1, 2)
                            If isInt(c) Then
                                r.Write(New Byte() {&H26, 8})
                            Else
                                r.WriteByte(&HE7) : W(r, &HFFFF, 2) : r.Write(Collation)
                            End If
                            Dim name = Encoding.Unicode.GetBytes(reader.GetName(c))
                            r.WriteByte(name.Length \ 2) : r.Write(name)
                        Next
                        For Each row In rows
                            r.WriteByte(&HD1)
                            For c = 0 To row.Length - 1
                                If TypeOf row(c) Is DBNull Then
                                    W(r, If(isInt(c), 0, -1), If(isInt(c), 1, 8))
                                ElseIf isInt(c) Then
                                    r.WriteByte(8) : W(r, row(c), 8)
                                Else
                                    Dim text = Encoding.Unicode.GetBytes(row(c).ToString())
                                    W(r, text.Length, 8)
                                    If text.Length > 0 Then W(r, text.Length, 4) : r.Write(text)
                                    W(r, 0, 4)
                                End If
                            Next
                        Next
                        Done(r, &H10, &HC1, rows.Count)
                    End Using
                End Using
            End SyncLock
        Catch ex As Exception
            ' ERROR: number, state, class 16, the message, server and procedure names, line
            Dim message = Encoding.Unicode.GetBytes(ex.Message)
            r.WriteByte(&HAA) : W(r, 14 + message.Length, 2) : W(r, 50000, 4) : r.WriteByte(1) : r.WriteByte(16)
            W(r, message.Length \ 2, 2) : r.Write(message) : W(r, 0, 2) : W(r, 1, 4)
            Done(r, 2, 0, 0)
        End Try
    End Sub

    Sub Done(r As Stream, status As Integer, command As Integer, count As Long)
        r.WriteByte(&HFD) : W(r, status, 2) : W(r, command, 2) : W(r, count, 8)
    End Sub

    Sub W(r As Stream, value As Long, size As Integer)
        r.Write(BitConverter.GetBytes(value), 0, size)
    End Sub

    Sub Send(s As Stream, data As Byte())
        Dim p = 0
        Do
            Dim size = Math.Min(4088, data.Length - p)
            s.Write(New Byte() {4, If(p + size = data.Length, 1, 0), (size + 8) >> 8, (size + 8) And 255, 0, 0, 1, 0})
            s.Write(data, p, size)
            p += size
        Loop Until p = data.Length
    End Sub
End Module
