' Gives VB code an ADO-like recordset and connection over System.Data.SQLite. ConnectionSQLite
' builds the provider connection string from its DataSource, Version, pwd and pooling settings. It
' keeps one SQLiteConnection with a reused command and an optional transaction, and runs non-query
' statements on it. RecordsetSQLite fills a DataTable from a query and walks it with a row cursor
' and EOF/BOF flags; the query runs either on that shared connection, joining its transaction, or
' on a fresh connection from the string, and the table can also be loaded or written as plain or
' gzip-compressed XML. To write data, AddNew loads only the column schema and a detached row, the
' caller fills it through Fields, and EndAdd turns the row into field/value pairs that Insert or
' Update render as SQL text. Option Compare Text makes every string = comparison and Select Case
' on strings in this file case-insensitive.
Option Compare Text
Option Explicit On
Option Strict Off

Imports System.IO
Imports System.Text
Imports System.Data.SQLite
Imports System.ComponentModel
Imports System.IO.Compression
Imports System.Runtime.InteropServices

''' <summary>
''' Only groups the recordset, connection and interface types; it holds no state of its own.
''' </summary>
Public Class SQLiteData
    ''' <summary>
    ''' Keeps one DataTable and a cursor _X into its Rows; each Open, AddNew, SetXML or DataTable
    ''' assignment refills or replaces that table, and the stored source, connection and Connection
    ''' flag let Requery repeat the last Open.
    ''' </summary>
    Public Class RecordsetSQLite
        Dim _Tabela As New DataTable
        Dim _Row As DataRow
        ''' <summary>
        ''' True from AddNew until the next Open or Close; while set, Fields reads and writes the
        ''' detached _Row instead of Rows(_X).
        ''' </summary>
        Dim _NewRow As Boolean = False
        ''' <summary>
        ''' 0 after Close, 1 after any Open, AddNew or table load; exposed through State.
        ''' </summary>
        Dim _State As Byte = 0
        ''' <summary>
        ''' Zero-based index into _Tabela.Rows of the current row; the Move methods keep it in
        ''' range, but AbsolutePosition writes it unchecked.
        ''' </summary>
        Dim _X As Long = 0
        Dim _Source As String = ""
        Dim _ActiveConnection As ConnectionSQLite
        ''' <summary>
        ''' The Connection flag of the last Open or AddNew: True means the shared NetConnection and
        ''' its transaction were used, False a new connection from NetConnectionString.
        ''' </summary>
        Dim _Connection As Boolean = False

#Region "Montar SQL - Insert e Update"
        ''' <summary>
        ''' Index of the last filled slot in Campo and Value; -1 means the pair lists are empty.
        ''' </summary>
        Private x As Integer = -1
        ''' <summary>
        ''' Campo and Value are parallel arrays: entry i of each is one column name and its SQL
        ''' literal, grown by one slot per Add.
        ''' </summary>
        Private Campo() As String
        Private Value() As String
        ''' <summary>
        ''' Selects how Add turns a value into SQL text; Add also handles the value 6, which has no
        ''' member here and quotes a date in its default string form.
        ''' </summary>
        Public Enum TP As Byte
            Decimal_0 = 0
            Inteiro_1 = 1
            Texto_2 = 2
            Data_Hora_3 = 3
            Outro_4 = 4
            Data_Access_5 = 5
        End Enum

        ''' <summary>
        ''' Empties the pair lists; EndAdd calls it before rebuilding them, and callers building SQL
        ''' by hand call it between statements.
        ''' </summary>
        Public Sub Clear()
            Campo = Nothing
            Value = Nothing
            x = -1
        End Sub

        ''' <summary>
        ''' Appends one column and its SQL literal to the pair lists; a call with no field name
        ''' empties the lists just as Clear does. Only DBNull counts as null for the numeric and
        ''' text types, so Nothing goes through the conversion: as Decimal_0 it gives ' 0', as
        ''' Texto_2 it gives ''. For the date types any value IsDate rejects, DBNull included,
        ''' becomes null.
        ''' </summary>
        Public Sub Add(Optional ByVal byCampo As String = "",
                       Optional ByVal byValue As Object = Nothing,
                       Optional ByVal byTipo As TP = TP.Decimal_0)
            Dim fValue As String = ""
            If byCampo = "" Then
                Campo = Nothing
                Value = Nothing
                x = -1
            Else
                ' x is -1 before the first Add, as after Clear or an Add with an empty field, so
                ' the first pair lands at index 0.
                x = x + 1
                ' ReDim Preserve copies both arrays on each Add, keeping earlier pairs and adding
                ' one empty slot at index x.
                ReDim Preserve Campo(x)
                ReDim Preserve Value(x)
                Select Case byTipo
                    Case TP.Decimal_0
                        If IsDBNull(byValue) Then
                            fValue = "null"
                        Else
                            ' Str writes a period as decimal separator whatever the culture and
                            ' puts a leading space before a non-negative number, so 3.5 gives '
                            ' 3.5' and -2 gives '-2'.
                            fValue = Str(CDbl(byValue))
                        End If
                    Case TP.Inteiro_1
                        If IsDBNull(byValue) Then
                            fValue = "null"
                        Else
                            ' The CStr text goes in unquoted, so the value must already read as an
                            ' SQL number.
                            fValue = CStr(byValue)
                        End If
                    Case TP.Texto_2
                        If IsDBNull(byValue) Then
                            fValue = "null"
                        Else
                            ' Single quotes are doubled so the text stays one SQL string literal,
                            ' for example it's becomes 'it''s'.
                            fValue = "'" & Replace(CStr(byValue), "'", "''") & "'"
                        End If
                    Case TP.Data_Hora_3
                        If Not IsDate(byValue) Then
                            fValue = "null"
                        Else
                            ' Written year first, down to milliseconds, inside single quotes.
                            fValue = "'" & Format(CDate(byValue), "yyyy/MM/dd HH:mm:ss.fff") & "'"
                        End If
                    Case TP.Outro_4
                        ' Goes in unquoted and unescaped, so the caller supplies a ready SQL
                        ' fragment; EndAdd uses this for blob literals and the word null.
                        fValue = "" & byValue & ""
                    Case TP.Data_Access_5
                        If Not IsDate(byValue) Then
                            fValue = "null"
                        Else
                            ' Keeps only day, month and year, day first, inside single quotes.
                            fValue = "'" & Format(byValue, "dd/MM/yyyy") & "'"
                        End If
                    ' The date is quoted in its default string conversion, which follows the
                    ' current culture.
                    Case 6
                        If Not IsDate(byValue) Then
                            fValue = "null"
                        Else
                            fValue = "'" & byValue & "'"
                        End If
                End Select
                Campo(x) = byCampo
                Value(x) = fValue
            End If
        End Sub

        ''' <summary>
        ''' Renders the pairs as '(c1,c2) values (v1,v2)', to follow 'insert into table'; Campo
        ''' needs at least one pair, since Campo(0) is read. With byRemove, a column that appears
        ''' again later, compared case-insensitively with square brackets removed, is skipped, so
        ''' the last Add of each column wins and columns keep the order of their last appearance:
        ''' adding a, b, [A] yields '(b,[A]) values (vb,vA)'.
        ''' </summary>
        Public Function Insert(Optional ByVal byRemove As Boolean = False) As String
            Dim i, k As Integer
            Dim byCampo As String = ""
            Dim byValue As String = ""
            Dim fexit As Boolean
            If Not byRemove Then
                byCampo = "(" & Campo(0)
                byValue = "(" & Value(0)
                For i = 1 To UBound(Campo)
                    byCampo = byCampo & "," & Campo(i)
                    byValue = byValue & "," & Value(i)
                Next
            Else
                ' Finds the first column with no later duplicate to open both lists; the last
                ' entry never has a later duplicate, so the search always stops by then, and Exit
                ' For leaves i on that index.
                For i = 0 To UBound(Campo)
                    fexit = False
                    For k = (i + 1) To UBound(Campo)
                        If UCase(Replace(Replace(Campo(i), "[", ""), "]", "")) = UCase(Replace(Replace(Campo(k), "[", ""), "]", "")) Then
                            fexit = True
                        End If
                    Next
                    If fexit = False Then
                        byCampo = "(" & Campo(i)
                        byValue = "(" & Value(i)
                        Exit For
                    End If
                Next
                ' The For evaluates i + 1 once as its start before reusing i as the counter, so
                ' scanning resumes just after the column that opened the lists.
                For i = (i + 1) To UBound(Campo)
                    fexit = False
                    For k = (i + 1) To UBound(Campo)
                        If UCase(Replace(Replace(Campo(i), "[", ""), "]", "")) = UCase(Replace(Replace(Campo(k), "[", ""), "]", "")) Then
                            fexit = True
                        End If
                    Next
                    If fexit = False Then
                        byCampo = byCampo & "," & Campo(i)
                        byValue = byValue & "," & Value(i)
                    End If
                Next
            End If
            Return byCampo & ") values " & byValue & ")"
        End Function

        ''' <summary>
        ''' Renders the pairs as ' set c1 = v1,c2 = v2 ', to sit between 'update table' and a where
        ''' clause. With byRemove a later duplicate again wins, but names are compared
        ''' case-insensitively without removing square brackets, so [a] and a count as different
        ''' columns here.
        ''' </summary>
        Public Function Update(Optional ByVal byRemove As Boolean = False) As String
            Dim i, k As Integer
            Dim byCampo As String = ""
            Dim byValue As String = ""
            Dim fexit As Boolean
            If Not byRemove Then
                byValue = Campo(0) & " = " & Value(0)
                For i = 1 To UBound(Campo)
                    byValue = byValue & "," & Campo(i) & " = " & Value(i)
                Next
            Else
                For i = 0 To UBound(Campo)
                    fexit = False
                    For k = (i + 1) To UBound(Campo)
                        If UCase(Campo(i)) = UCase(Campo(k)) Then
                            fexit = True
                        End If
                    Next
                    If fexit = False Then
                        byValue = Campo(i) & " = " & Value(i)
                        Exit For
                    End If
                Next
                For i = (i + 1) To UBound(Campo)
                    fexit = False
                    For k = (i + 1) To UBound(Campo)
                        If UCase(Campo(i)) = UCase(Campo(k)) Then
                            fexit = True
                        End If
                    Next
                    If fexit = False Then
                        byValue = byValue & "," & Campo(i) & " = " & Value(i)
                    End If
                Next
            End If
            Return " set " & byValue & " "
        End Function
#End Region

#Region "XML X Recordset"
        ''' <summary>
        ''' The getter returns the live table, so changes made through it are seen by Fields and the
        ''' Move methods; the setter resets the cursor through StartDataTable.
        ''' </summary>
        Public Property DataTable() As DataTable
            Set(value As DataTable)
                _Tabela = value
                StartDataTable()
            End Set
            Get
                Return _Tabela
            End Get
        End Property

        ''' <summary>
        ''' Loads the first table of an XML document into the recordset. The schema is read before
        ''' the data so the columns get their declared types; with both strings empty, or XML that
        ''' yields no table, the current table stays as it was.
        ''' </summary>
        Public Sub SetXML(Optional Xml As String = "",
                          Optional XmlSchema As String = "")
            Dim ds As New DataSet
            If XmlSchema <> "" Then
                ds.ReadXmlSchema(New StringReader(XmlSchema))
            End If
            If Xml <> "" Then
                ds.ReadXml(New StringReader(Xml))
            End If
            If ds.Tables.Count = 0 Then
                Exit Sub
            End If
            _Tabela = ds.Tables(0)
            StartDataTable()
        End Sub

        Public Sub SetXMLDecompress(ByVal compressString As String)
            Dim compressBeforeByte As Byte() = Nothing
            ' Close resets the current table's rows and columns, so ReadXml rebuilds the columns
            ' from the schema written into the compressed XML.
            Close()
            ' Decodes with the same code page GetXMLCompress used to encode, giving back the exact
            ' gzip bytes.
            compressBeforeByte = Encoding.GetEncoding(28591).GetBytes(compressString)
            Using ms As New MemoryStream(compressBeforeByte)
                Using decompressionStream As New GZipStream(ms, CompressionMode.Decompress, True)
                    _Tabela.ReadXml(decompressionStream)
                End Using
            End Using
            StartDataTable()
        End Sub
        ''' <summary>
        ''' Converts between text and bytes with Encoding.Default; the compressed XML methods do not
        ''' go through these helpers but use their own code page.
        ''' </summary>
        Public Function GetBytes(ByVal text As String) As Byte()
            Return System.Text.Encoding.Default.GetBytes(text)
        End Function

        Public Function GetString(ByVal bytes As Byte()) As String
            Return System.Text.Encoding.Default.GetString(bytes)
        End Function
        ''' <summary>
        ''' Writes the table with its schema through gzip into memory and returns the compressed
        ''' bytes as text for SetXMLDecompress to reverse. TableName is set on the live table and
        ''' stays set.
        ''' </summary>
        Public Function GetXMLCompress(ByVal TableName As String) As String
            Dim compressBeforeByte As Byte() = Nothing
            _Tabela.TableName = TableName
            Using ms As New MemoryStream
                Using compressionStream As New GZipStream(ms, CompressionMode.Compress, True)
                    _Tabela.WriteXml(compressionStream, XmlWriteMode.WriteSchema)
                End Using
                ' ToArray runs after the gzip stream is disposed, which flushes its last block and
                ' footer into ms; leaveOpen True keeps ms usable at that point.
                compressBeforeByte = ms.ToArray()
            End Using
            ' The compressed bytes travel as Latin-1 text, which maps every byte to one character
            ' (Encoding.Default is UTF-8 under Mono and would lose bytes); SetXMLDecompress has to
            ' decode them with the same code page to get the gzip bytes back.
            Return Encoding.GetEncoding(28591).GetString(compressBeforeByte)
        End Function
        ''' <summary>
        ''' Names the table, which becomes the element name of each row, and returns the XML; by
        ''' default the schema is inlined so SetXML can rebuild typed columns from this one string.
        ''' </summary>
        Public Function GetXML(ByVal TableName As String,
                               Optional ByVal mode As XmlWriteMode = XmlWriteMode.WriteSchema) As String
            Dim s As New StringWriter
            _Tabela.TableName = TableName
            _Tabela.WriteXml(s, mode)
            Return s.ToString
        End Function

        ''' <summary>
        ''' Returns only the schema, for SetXML's XmlSchema argument next to data written with
        ''' XmlWriteMode.IgnoreSchema.
        ''' </summary>
        Public Function GetXMLSchema(ByVal TableName As String) As String
            Dim s As New StringWriter
            _Tabela.TableName = TableName
            _Tabela.WriteXmlSchema(s)
            Return s.ToString
        End Function

        ''' <summary>
        ''' Resets the cursor after the table is replaced from outside a query: position 0, EOF and
        ''' BOF both True only when there are no rows, State 1, and the stored source and connection
        ''' cleared since the data no longer comes from them.
        ''' </summary>
        Private Sub StartDataTable()
            _X = 0
            If _Tabela.Rows.Count = 0 Then
                _EOF = True
                _BOF = True
            Else
                _EOF = False
                _BOF = False
            End If
            _ActiveConnection = Nothing
            _Source = ""
            _Connection = False
            _State = 1
        End Sub

#End Region

#Region "API Recordset"
        Public ReadOnly Property State() As Byte
            Get
                Return _State
            End Get
        End Property

        ''' <summary>
        ''' The Move methods, Open, AddNew and StartDataTable always set _EOF and _BOF together, so
        ''' after them either being True means the cursor left the rows or there are none.
        ''' </summary>
        Dim _EOF As Boolean = True
        ''' <summary> Usado para saber quando o recordset já está na última linha </summary>
        Public Property EOF() As Boolean
            Set(value As Boolean)
                _EOF = value
            End Set
            Get
                Return _EOF
            End Get
        End Property

        ''' <summary>
        ''' Writes _X directly, with no range check and no change to EOF or BOF; Fields then reads
        ''' Rows at that index.
        ''' </summary>
        Public Property AbsolutePosition As Integer
            Set(value As Integer)
                _X = value
            End Set
            Get
                Return _X
            End Get
        End Property
        ''' <summary>
        ''' After a paged Open this counts only the rows of the page; the total comes back through
        ''' Open's RowCount argument.
        ''' </summary>
        Public ReadOnly Property RecordCount As Integer
            Get
                Return _Tabela.Rows.Count
            End Get
        End Property

        Dim _BOF As Boolean = True
        ''' <summary> Usado para saber se o Registro ativo está no início do Recordset. </summary>
        Public Property BOF() As Boolean
            Set(value As Boolean)
                _BOF = value
            End Set
            Get
                Return _BOF
            End Get
        End Property

        ''' <summary>Move o ponteiro para o próximo Registro do Recordset. </summary>
        Public Sub MoveNext()
            ' Stepping past the last row sets both EOF and BOF and leaves _X on the last row, so
            ' 'Do While Not rs.EOF ... rs.MoveNext' reads each row once: with 3 rows _X goes 0, 1,
            ' 2, then 3 > 2 ends the loop.
            If _Tabela Is Nothing Then
                _BOF = True
                _EOF = True
                Exit Sub
            Else
                If _Tabela.Rows.Count = 0 Then
                    _BOF = True
                    _EOF = True
                    Exit Sub
                Else
                    If _X + 1 > _Tabela.Rows.Count - 1 Then
                        _BOF = True
                        _EOF = True
                        Exit Sub
                    Else
                        _X = _X + 1
                        _EOF = False
                        _BOF = False
                    End If
                End If
            End If
        End Sub
        ''' <summary>Move o ponteiro para o Registro anterior do Recordset.</summary>
        Public Sub MovePrevious()
            ' Mirror of MoveNext: stepping before row 0 sets both EOF and BOF, not only BOF, and
            ' _X stays 0.
            If _Tabela Is Nothing Then
                _BOF = True
                _EOF = True
                Exit Sub
            Else
                If _Tabela.Rows.Count = 0 Then
                    _BOF = True
                    _EOF = True
                    Exit Sub
                Else
                    If _X - 1 < 0 Then
                        _BOF = True
                        _EOF = True
                        Exit Sub
                    Else
                        _X = _X - 1
                        _BOF = False
                        _EOF = False
                    End If
                End If
            End If
        End Sub

        ''' <summary> Move o ponteiro para o último Registro do Recordset.</summary>
        Public Sub MoveLast()
            ' Puts the cursor on the last row, for example 5 rows give _X = 4, and clears both
            ' flags.
            If _Tabela Is Nothing Then
                _BOF = True
                _EOF = True
                Exit Sub
            Else
                If _Tabela.Rows.Count = 0 Then
                    _BOF = True
                    _EOF = True
                    Exit Sub
                Else
                    _BOF = False
                    _EOF = False
                    _X = _Tabela.Rows.Count - 1
                End If
            End If
        End Sub

        ''' <summary> Move o ponteiro para o primeiro Registro do Recordset.</summary>
        Public Sub MoveFirst()
            ' _X is zeroed before the checks, so even an empty table leaves the cursor at 0.
            _X = 0
            If _Tabela Is Nothing Then
                _BOF = True
                _EOF = True
                Exit Sub
            Else
                If _Tabela.Rows.Count = 0 Then
                    _BOF = True
                    _EOF = True
                    Exit Sub
                Else
                    _BOF = False
                    _EOF = False
                End If
            End If
        End Sub

        ''' <summary> Retorna ou define o valor de uma coluna.</summary>
        Default Public Property Fields(Column As String) As Object
            Get
                ' A Column string that IsNumeric accepts is taken as a zero-based column index, so
                ' '2' reads the third column and a column whose name looks numeric can only be
                ' reached by index. After AddNew the detached _Row is read as is, DBNull included;
                ' otherwise DBNull in the current row comes back as DefaultValue for the column
                ' type.
                If _NewRow Then
                    If IsNumeric(Column) Then
                        Return _Row(CInt(Column))
                    Else
                        Return _Row(Column)
                    End If
                Else
                    If IsNumeric(Column) Then
                        If IsDBNull(_Tabela.Rows(_X)(CInt(Column))) Then
                            Return DefaultValue(_Tabela.Columns(CInt(Column)).DataType.FullName)
                        Else
                            Return _Tabela.Rows(_X)(CInt(Column))
                        End If
                    Else
                        If IsDBNull(_Tabela.Rows(_X)(Column)) Then
                            Return DefaultValue(_Tabela.Columns(Column).DataType.FullName)
                        Else
                            Return _Tabela.Rows(_X)(Column)
                        End If
                    End If
                End If
            End Get
            Set(value As Object)
                ' Writes go to the detached new row after AddNew, otherwise straight into
                ' Rows(_X); nothing reaches the database until the caller runs SQL built by EndAdd
                ' with Insert or Update.
                If _NewRow Then
                    If IsNumeric(Column) Then
                        _Row(CInt(Column)) = value
                    Else
                        _Row(Column) = value
                    End If
                Else
                    If IsNumeric(Column) Then
                        _Tabela.Rows(_X)(CInt(Column)) = value
                    Else
                        _Tabela.Rows(_X)(Column) = value
                    End If
                End If
            End Set
        End Property
        ''' <summary>
        ''' Value returned in place of DBNull: an empty string for date, text and object columns and
        ''' 0 for every other type, so a null date reads as '' and a null count as 0.
        ''' </summary>
        Private Function DefaultValue(ByVal DataTypeFullName As String) As Object
            Select Case DataTypeFullName
                Case "System.DateTime"
                    Return ""
                Case "System.String"
                    Return ""
                Case "System.Object"
                    Return ""
                Case Else
                    Return 0
            End Select
        End Function

        ''' <summary>
        ''' Gives the short .NET type name, such as Int64 or String, of a column picked by index or
        ''' name with the same numeric rule as Fields.
        ''' </summary>
        Public ReadOnly Property FieldsType(Column As String) As String
            Get
                If IsNumeric(Column) Then
                    Return _Tabela.Columns(CInt(Column)).DataType.Name
                Else
                    Return _Tabela.Columns(Column).DataType.Name
                End If
            End Get
        End Property

        Public ReadOnly Property FieldsName(Index As Int16) As String
            Get
                Return _Tabela.Columns(Index).ColumnName
            End Get
        End Property

        Public ReadOnly Property FieldsCount As Int16
            Get
                Return _Tabela.Columns.Count
            End Get
        End Property

        ''' <summary> Descarta as alterações feitas em um Recordset. </summary>
        Public Sub Close()
            ' Reset drops rows and columns but keeps the same DataTable object; _X, EOF and BOF
            ' keep their old values while State becomes 0.
            _Tabela.Reset()
            _ActiveConnection = Nothing
            _Source = ""
            _Connection = False
            _State = 0
            _Row = Nothing
            _NewRow = False
        End Sub

        ''' <summary> Atualiza os dados em um objeto Recordset com os dados da fonte de dados (banco de dados).</summary>
        Public Sub Requery()
            ' Runs the stored query again with the same connection and Connection flag; paging
            ' arguments are not stored, so a paged result comes back whole.
            Open(_Source, _ActiveConnection, _Connection)
        End Sub

        Public ReadOnly Property Source As String
            Get
                Return _Source
            End Get
        End Property


        ''' <summary> Cria uma cópia de um objeto Recordset existente. </summary>
        Public ReadOnly Property Clone As RecordsetSQLite
            Get
                ' MemberwiseClone copies fields only, so the copy has its own cursor and flags but
                ' shares the DataTable and _Row: edits through either show in both, and Close on
                ' one empties the other's table.
                Return MemberwiseClone()
            End Get
        End Property

        ''' <summary>
        ''' Replaces the table with the query result and puts the cursor on the first row.
        ''' Connection False gives the adapter the connection string, so it opens and closes its own
        ''' connection outside any transaction; True uses the shared NetConnection and attaches its
        ''' current NetTransaction. With Page above 0 the whole query is first counted into
        ''' RowCount, then only one page is kept.
        ''' </summary>
        Public Sub Open(Source As String,
                        ActiveConnection As ConnectionSQLite,
                        Optional Connection As Boolean = True,
                        Optional Page As Long = 0,
                        Optional Rows As Long = 10,
                        Optional ByRef RowCount As Long = 0)
            Dim com As SQLiteDataAdapter
            Dim ocount As New DataTable
            ' Reset clears columns as well as rows, so a query with other columns does not inherit
            ' earlier ones.
            _Tabela.Reset()

            If Page > 0 Then
                ' The whole query is counted as a derived table, so a subquery in the column list
                ' or in the WHERE clause keeps its own FROM; SQLite accepts its ORDER BY there.
                Dim sqlcount As String = "select count(0) as [RowCount] from (" & Source & ")"
                If ActiveConnection.NetConnectionString = "" Then
                    ' An empty connection string only shows a message box; execution goes on.
                    MsgBox("Conection string vazio para comando: " & Source)
                End If
                If Not Connection Then
                    com = New SQLiteDataAdapter(sqlcount, ActiveConnection.NetConnectionString)
                    ' CommandTimeout counts seconds.
                    com.SelectCommand.CommandTimeout = 5000
                    com.Fill(ocount)
                    If ocount.Rows.Count > 0 Then
                        ' RowCount is ByRef: the caller gets the row count of the whole query, not
                        ' of the page; with Page 0 it keeps the value passed in.
                        RowCount = ocount.Rows(0)("RowCount")
                    End If
                Else
                    com = New SQLiteDataAdapter(sqlcount, ActiveConnection.NetConnection)
                    com.SelectCommand.CommandTimeout = 5000
                    com.Fill(ocount)
                    If ocount.Rows.Count > 0 Then
                        RowCount = ocount.Rows(0)("RowCount")
                    End If
                End If
            End If

            If Not Connection Then
                com = New SQLiteDataAdapter(Source, ActiveConnection.NetConnectionString)
                com.SelectCommand.CommandTimeout = 5000
            Else
                com = New SQLiteDataAdapter(Source, ActiveConnection.NetConnection)
                com.SelectCommand.Transaction = ActiveConnection.NetTransaction
                com.SelectCommand.CommandTimeout = 5000
            End If
            _X = 0
            If Page > 0 Then
                ' Page is 1-based: Fill skips (Page - 1) * Rows rows and keeps at most Rows, so
                ' Page 3 with Rows 10 keeps rows 21 to 30 of the result, or fewer at the end.
                com.Fill(((Page - 1) * Rows), Rows, _Tabela)
            Else
                com.Fill(_Tabela)
            End If
            If _Tabela.Rows.Count = 0 Then
                _EOF = True
                _BOF = True
            Else
                _EOF = False
                _BOF = False
            End If
            ' Stored only once the fill has succeeded, so a failing query leaves the previous
            ' values for Requery.
            _ActiveConnection = ActiveConnection
            _Source = Source
            _Connection = Connection
            _State = 1
            _NewRow = False
        End Sub

        ''' <summary> Abre um cursor que representa um conjunto de registros de uma determinada tabela ou o resultado de uma consulta ou procedimento armazenado.</summary>
        Public Sub Open(ActiveConnection As SQLiteData.ConnectionSQLite,
                        Source As String)
            ' Same as Open(Source, ActiveConnection) with the arguments swapped: shared
            ' connection, no paging.
            Open(Source, ActiveConnection)
        End Sub
        ''' <summary> Abre um cursor que representa um conjunto de registros de uma determinada tabela ou o resultado de uma consulta ou procedimento armazenado. </summary>
        Public Sub Open(ActiveConnection As SQLiteData.ConnectionSQLite,
                        Source As String,
                        Connection As Boolean)
            ' Same, with an explicit Connection flag.
            Open(Source, ActiveConnection, Connection)
        End Sub

        ''' <summary>
        ''' Prepares a blank row for insertion: FillSchema loads the columns of Source with their
        ''' types, keys and constraints without reading rows, and NewRow creates a row with column
        ''' defaults that is never added to the table. The row is filled through Fields and turned
        ''' into SQL by EndAdd.
        ''' </summary>
        Public Sub AddNew(Source As String,
                          ActiveConnection As ConnectionSQLite, Optional ByVal Connection As Boolean = True)
            _Tabela.Reset()
            Dim com As SQLiteDataAdapter
            If Not Connection Then
                com = New SQLiteDataAdapter(Source, ActiveConnection.NetConnectionString)
            Else
                com = New SQLiteDataAdapter(Source, ActiveConnection.NetConnection)
                com.SelectCommand.Transaction = ActiveConnection.NetTransaction
            End If
            _X = 0
            com.FillSchema(_Tabela, SchemaType.Mapped)
            _ActiveConnection = ActiveConnection
            _Source = Source
            _Connection = Connection
            _State = 1
            _Row = _Tabela.NewRow
            _NewRow = True
            ' Cleared so loops testing EOF see a current row; Fields reads _Row while _NewRow is
            ' set.
            _EOF = False
            _BOF = False
        End Sub

        ''' <summary>
        ''' Rebuilds the pair lists from one row so Insert or Update can render it: after AddNew the
        ''' new row, otherwise the current row when EOF is False. Each column name is wrapped in
        ''' square brackets and its value converted according to the column's .NET type; with _Row
        ''' Nothing the lists are left as they were.
        ''' </summary>
        Public Sub EndAdd()
            If Not _NewRow Then
                If Not _EOF Then
                    _Row = _Tabela.Rows(_X)
                End If
            End If
            If _Row Is Nothing Then
                Exit Sub
            End If
            Clear()
            ' The loop variable x is a local that hides the field x inside the loop; Add still
            ' advances the field.
            For x As Integer = 0 To _Row.Table.Columns.Count - 1
                Select Case _Row.Table.Columns(x).DataType.FullName
                    Case "System.DateTime"
                        Add("[" & _Row.Table.Columns(x).ColumnName & "]", _Row(x), SQLiteData.RecordsetSQLite.TP.Data_Hora_3)
                    Case "System.String"
                        Add("[" & _Row.Table.Columns(x).ColumnName & "]", _Row(x), SQLiteData.RecordsetSQLite.TP.Texto_2)
                    Case "System.Object"
                        Add("[" & _Row.Table.Columns(x).ColumnName & "]", _Row(x), SQLiteData.RecordsetSQLite.TP.Texto_2)
                    Case "System.Guid"
                        ' A Guid goes as its text form in quotes.
                        Add("[" & _Row.Table.Columns(x).ColumnName & "]", _Row(x).ToString, SQLiteData.RecordsetSQLite.TP.Texto_2)
                    Case "System.Int64"
                        ' Written with all its digits; through CDbl, 16 or more digits would lose some.
                        Add("[" & _Row.Table.Columns(x).ColumnName & "]", _Row(x), SQLiteData.RecordsetSQLite.TP.Inteiro_1)
                    Case "System.Byte[]"
                        ' A blob goes as a SQLite hexadecimal literal, for example X'01FF'.
                        Add("[" & _Row.Table.Columns(x).ColumnName & "]", If(IsDBNull(_Row(x)), "null", "X'" & BitConverter.ToString(_Row(x)).Replace("-", "") & "'"), SQLiteData.RecordsetSQLite.TP.Outro_4)
                    Case Else
                        ' Other types, such as Double, Decimal and Int32, take the default
                        ' Decimal_0 path through CDbl and Str, so a Boolean True is written as -1.
                        Add("[" & _Row.Table.Columns(x).ColumnName & "]", _Row(x))
                End Select
            Next
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' ClassInterfaceType.None keeps COM from generating a class interface for this type.
    ''' </summary>
    <ClassInterface(ClassInterfaceType.None)>
    Public Class ConnectionSQLite
#Region "Connection"
        ''' <summary>
        ''' One SQLiteConnection object serves the instance; Open and OpenThread close and reopen it
        ''' with a rebuilt string, and the NetConnection setter can swap in another.
        ''' </summary>
        Private _NetConnection As New SQLiteConnection()
        ''' <summary>
        ''' Created by Open or OpenThread and reused by Execute(Source), which needs one of them to
        ''' have run first.
        ''' </summary>
        Private _Command As SQLiteCommand
        ''' <summary>
        ''' Set by BeginTrans and cleared by CommitTrans; Execute and connected recordsets attach
        ''' whatever it holds, Nothing included.
        ''' </summary>
        Private _Transaction As SQLiteTransaction

        Enum enumTypeConnection As Byte
            Online = 0
            OFFline = 1
        End Enum
        Private _TypeConnection As enumTypeConnection
        Public Property TypeConnection As enumTypeConnection
            Set(value As enumTypeConnection)
                _TypeConnection = value
            End Set
            Get
                Return _TypeConnection
            End Get
        End Property
        Public Property NetTransaction() As SQLiteTransaction
            Set(ByVal value As SQLiteTransaction)
                _Transaction = value
            End Set
            Get
                Return _Transaction
            End Get
        End Property

        Public Property NetConnection As SQLiteConnection
            Set(value As SQLiteConnection)
                _NetConnection = value
            End Set
            Get
                Return _NetConnection
            End Get
        End Property

        ''' <summary>
        ''' In seconds and used only by OpenThread as its wait limit; the setter still rebuilds the
        ''' string, though the timeout is not part of it.
        ''' </summary>
        Private _ConnectionTimeout As Long = 10
        Public Property ConnectionTimeout As Long
            Set(value As Long)
                _ConnectionTimeout = value
                MontarConexao()
            End Set
            Get
                Return _ConnectionTimeout
            End Get
        End Property
        Private _pwd As String = ""
        Public Property pwd As String
            Set(value As String)
                _pwd = value
                MontarConexao()
            End Set
            Get
                Return _pwd
            End Get
        End Property

        ''' <summary>
        ''' Default 3, written as the Version key.
        ''' </summary>
        Private _Version As String = "3"
        Public Property Version As String
            Set(value As String)
                _Version = value
                MontarConexao()
            End Set
            Get
                Return _Version
            End Get
        End Property

        Private _DataSource As String = ""
        Public Property DataSource As String
            Set(value As String)
                _DataSource = value
                MontarConexao()
            End Set
            Get
                Return _DataSource
            End Get
        End Property

        ''' <summary>
        ''' Builds the provider string from the fields alone, so keys set through
        ''' NetConnectionString other than Data Source and Password are dropped at the next rebuild.
        ''' DataSource a.db, Version 3, no password and pooling on give 'Pooling=True;Data
        ''' Source=a.db;Version=3;datetimeformat=CurrentCulture;'; that last key makes the provider
        ''' read and write dates in the current culture's format.
        ''' </summary>
        Private Sub MontarConexao()
            ' An empty Password is left out: even empty, it makes the provider call sqlite3_key, which
            ' a SQLite without encryption does not have.
            _NetConnectionString = "Data Source=" & _DataSource & ";" &
                              "Version=" & _Version & ";" &
                              If(_pwd = "", "", "Password=" & _pwd & ";") &
                              "datetimeformat=CurrentCulture;"
            ' _Pooling keeps the last Open argument, so later property setters rebuild with the
            ' same pooling choice.
            If _Pooling Then
                _NetConnectionString = "Pooling=True;" & _NetConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Setting it only copies Data Source and Password into the fields; the provider string is
        ''' not rebuilt until a setter calling MontarConexao, or Open, runs.
        ''' </summary>
        Private _ConnectionString As String = ""
        Public Property ConnectionString As String
            Set(value As String)
                _ConnectionString = value
                CarregarConnectionString()
            End Set
            Get
                Return _ConnectionString
            End Get
        End Property

        ''' <summary>
        ''' Setting it stores the string as given and copies its Data Source and Password into the
        ''' fields; Open then rebuilds it from those fields.
        ''' </summary>
        Private _NetConnectionString As String = ""
        Public Property NetConnectionString As String
            Set(value As String)
                _NetConnectionString = value
                CarregarNetConnectionString()
            End Set
            Get
                Return _NetConnectionString
            End Get
        End Property


        ''' <summary>
        ''' Splits on ';' and takes the text after each key, so 'Data Source=a.db;Password=x' gives
        ''' DataSource a.db and pwd x. A key must start its segment exactly, with no leading space,
        ''' and if a key repeats the last one wins.
        ''' </summary>
        Private Sub CarregarNetConnectionString()
            Dim v() As String = Split(_NetConnectionString, ";", , CompareMethod.Text)
            Dim i As Long
            For i = 0 To UBound(v)
                If LCase(Left(v(i), 9)) = "Password=" Then
                    _pwd = Mid(v(i), 10)
                End If
                If LCase(Left(v(i), 12)) = "Data Source=" Then
                    _DataSource = Mid(v(i), 13)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Same parsing as CarregarNetConnectionString, with the same case-insensitive key checks.
        ''' </summary>
        Private Sub CarregarConnectionString()
            Dim v() As String = Split(_ConnectionString, ";", , CompareMethod.Text)
            Dim i As Long
            For i = 0 To UBound(v)
                If Left(v(i), 12) = "Data Source=" Then
                    _DataSource = Mid(v(i), 13)
                End If
                If Left(v(i), 9) = "Password=" Then
                    _pwd = Mid(v(i), 10)
                End If
            Next
        End Sub

        Private _State As Byte = 0
        ''' <summary>
        ''' Reports the live connection: 1 only when it is Open, otherwise 0, also when reading its
        ''' state throws.
        ''' </summary>
        Public ReadOnly Property State As Byte
            Get
                Dim ret As Byte
                Try
                    If _NetConnection.State = ConnectionState.Open Then
                        ret = 1
                    Else
                        ret = 0
                    End If
                Catch ex As Exception
                    ret = 0
                End Try
                Return ret
            End Get
        End Property
        Private _ConnectionCount As Short = 0
        Private _Pooling As Boolean = False
        Private _Test As Boolean = False

        ''' <summary>
        ''' Closes the held connection first so a repeated Open applies changed settings, then
        ''' rebuilds the string from the fields, opens, and creates the command Execute reuses.
        ''' </summary>
        Public Sub Open(Optional ByVal byContador As Short = 0,
                     Optional ByVal byTeste As Boolean = False,
                     Optional ByVal byPooling As Boolean = False)
            If _NetConnectionString = "" Then
                MsgBox("Conection string vazio para comando: " & "open")
            End If
            ' Closing a connection that is already closed does nothing, so the first Open passes
            ' here unharmed.
            _NetConnection.Close()
            _ConnectionCount = byContador
            _Pooling = byPooling
            _Test = byTeste
            MontarConexao()
            _NetConnection.ConnectionString = _NetConnectionString
            _NetConnection.Open()
            _Command = _NetConnection.CreateCommand
            _Command.Connection = _NetConnection
            _State = 1
        End Sub

        ''' <summary>
        ''' Same steps as Open, but the connection opens on a background thread and the caller waits
        ''' at most ConnectionTimeout seconds; a failed or late open throws an exception with its
        ''' own message instead of the provider's error.
        ''' </summary>
        Public Sub OpenThread(Optional ByVal byContador As Short = 0,
                     Optional ByVal byTeste As Boolean = False,
                     Optional ByVal byPooling As Boolean = False)
            If _NetConnectionString = "" Then
                MsgBox("Conection string vazio para comando: " & "open")
            End If
            _NetConnection.Close()
            _ConnectionCount = byContador
            _Pooling = byPooling
            _Test = byTeste
            MontarConexao()
            _NetConnection.ConnectionString = _NetConnectionString
            Dim quick As New QuickOpen()
            quick.OpenWithTimeout(_NetConnection, CInt(_ConnectionTimeout))
            _Command = _NetConnection.CreateCommand
            _Command.Connection = _NetConnection
            _State = 1
        End Sub

        ''' <summary>
        ''' One instance serves one open attempt: the worker thread starts the stopwatch and sets
        ''' connectSuccess, while OpenWithTimeout polls until the thread ends or the time runs out.
        ''' </summary>
        Private Class QuickOpen
            Dim sw As New Stopwatch()
            Dim connectSuccess As Boolean = False
            Dim conn As SQLiteConnection
            Public Sub New()
            End Sub

            Public Sub OpenWithTimeout(ByVal byConn As SQLiteConnection, ByVal timeout As Integer)
                conn = byConn
                ' Call a function to connect asynchronously with timeout
                Dim t = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf ThreadQuickOpen))
                ' A background thread does not keep the process alive, so an open still hanging
                ' after the timeout does not block shutdown.
                t.IsBackground = True
                t.Start()

                ' Join(1) waits one millisecond per pass and returns True once the thread ends,
                ' successful or not. The stopwatch starts only when the thread runs, so it reads 0
                ' until then; with timeout 10 the loop gives up after 10000 ms of opening.
                Do While timeout * 1000 > sw.ElapsedMilliseconds
                    If t.Join(1) Then
                        Exit Do
                    End If
                Loop

                ' If the connection did not succeed in time, throw an exception
                If Not connectSuccess Then
                    Throw New System.Exception("Tempo para conexão exedido.")
                End If

            End Sub

            Public Sub ThreadQuickOpen()
                Try
                    sw.Start()
                    conn.Open()
                    connectSuccess = True
                Catch ex As Exception
                    ' Swallow the exception here.
                    ' The caller checks connectSuccess and throws a generic exception if
                    ' it is false
                End Try
            End Sub
        End Class

        ''' <summary>
        ''' Disposes the shared command and closes the connection but keeps the SQLiteConnection
        ''' object; Open creates a new command before Execute can be used again.
        ''' </summary>
        Public Sub Close()
            If Not _Command Is Nothing Then
                _Command.Dispose()
            End If
            _NetConnection.Close()
            _State = 0
        End Sub

        ''' <summary>
        ''' Runs a statement through the reused command on the shared connection, attaching the
        ''' current transaction, or none after CommitTrans; the empty-string check only shows a
        ''' message and the statement still runs.
        ''' </summary>
        Public Sub Execute(Source As String)
            If _NetConnectionString = "" Then
                MsgBox("Conection string vazio para comando: " & Source)
            End If
            _Command.Transaction = _Transaction
            _Command.CommandText = Source
            _Command.CommandTimeout = 5000
            _Command.ExecuteNonQuery()
        End Sub

        ''' <summary>
        ''' True uses the shared connection and transaction; False opens a new connection from
        ''' NetConnectionString for this one statement and disposes it afterwards, outside any
        ''' transaction on the shared connection.
        ''' </summary>
        Public Sub Execute(Source As String, Connection As Boolean)
            If Connection Then
                Execute(Source)
            Else
                Using con As New SQLiteConnection(NetConnectionString)
                    Using com As New SQLiteCommand(Source, con)
                        con.Open()
                        com.CommandTimeout = 5000
                        com.ExecuteNonQuery()
                    End Using
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Until CommitTrans, Execute and recordsets opened or prepared with Connection True run
        ''' inside this transaction.
        ''' </summary>
        Public Sub BeginTrans()
            _Transaction = _NetConnection.BeginTransaction
        End Sub

        ''' <summary>
        ''' Needs BeginTrans first, since _Transaction is Nothing otherwise; clearing it afterwards
        ''' makes later statements run without a transaction.
        ''' </summary>
        Public Sub CommitTrans()
            _Transaction.Commit()
            _Transaction = Nothing
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Declares a connection contract with Server, uid and Database next to the SQLite members; its
    ''' Open signature matches ConnectionSQLite.Open except that byPooling defaults to True.
    ''' </summary>
    Public Interface ConnectionX
        ReadOnly Property State As Byte
        Property Server As String
        Property uid As String
        Property pwd As String
        Property ConnectionString As String
        Property Database As String
        Property NetConnection As SQLiteConnection
        Property NetConnectionString As String
        Property ConnectionTimeout As Long
        Property NetTransaction As SQLiteTransaction
        Sub Open(Optional ByVal byContador As Short = 0, Optional ByVal byTeste As Boolean = False, Optional ByVal byPooling As Boolean = True)
        Sub Close()
        Sub Execute(Source As String)
        Sub BeginTrans()
        Sub CommitTrans()
    End Interface
End Class
