''' <summary>
''' The main window: opens an assembly through AssemblyReader and lists its rows, coloured by their
''' flags, in a CustomColorCheckedListBox.
''' </summary>
Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each word array is matched by position to the Boolean fields of its flags structure once
    ''' Words sorts them into declaration order, so a word must sit at the same index as the field
    ''' it stands for.
    ''' </summary>
    Private Shared ReadOnly TypeWords As String() = {"PrivateScope", "Private", "FamANDAssem", "Assembly", "Family", "FamORAssem", "Public", "MaskAccess", "Concrete", "Sealed", "Abstract", "Class", "ValueType", "SpecialName", "BeforeFieldInit", "Enum", "Struct", "Delegate", "Unknown", "InitLocal", "ValidManagedModule"}
    Private Shared ReadOnly FieldWords As String() = {"CompilerControlled", "Private", "FamANDAssem", "Assembly", "Family", "FamORAssem", "Public", "Static", "InitOnly", "Literal", "NotSerialized", "ReuseSlot", "RTSpecialName", "HasFieldMarshal", "PinvokeImpl", "HasDefault", "HasFieldRVA"}
    Private Shared ReadOnly MethodWords As String() = {"Public", "Private", "Protected", "Internal", "ReuseSlot", "RTSpecialName", "PinvokeImpl", "HasSecurity", "RequireSecObject", "UnmanagedExport", "Synchronized", "HaveImportTable"}

    Private ReadOnly reader As New AssemblyReader()
    Private ReadOnly list As New CustomColorCheckedListBox()

    Public Sub New()
        Me.Text = "WELDEVIA"
        Me.Size = New System.Drawing.Size(900, 600)
        list.Dock = System.Windows.Forms.DockStyle.Fill
        ' Double-clicking a row shows that method's body; see ShowBody.
        AddHandler list.DoubleClick, AddressOf ShowBody

        Dim menu As New System.Windows.Forms.MenuStrip()
        menu.Items.Add("Save", Nothing, Sub() reader.SaveFile())
        menu.Items.Add("Errors", Nothing, Sub() CustomScrollableMessageBox.ShowMessage(reader.Errors, "Errors"))
        menu.Items.Add("Strings", Nothing, Sub() CustomScrollableMessageBox.ShowMessage(String.Join(vbCrLf, reader.Literals.Values), "Strings"))

        ' The menu is added after the filled list, which puts it behind the list in z-order.
        ' WinForms therefore docks it first, and the list fills only the space left below it.
        Me.Controls.Add(list)
        Me.Controls.Add(menu)
        Me.MainMenuStrip = menu
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' OpenFile must fill the reader before BuildRows reads its tables; the rows are added
        ' once, at load.
        reader.OpenFile()
        list.Items.AddRange(BuildRows(reader).ToArray())
    End Sub

    ''' <summary>
    ''' One list row for each TypeDef, Field, MethodDef, Param and Property row, each ended by "="
    ''' and the row's token.
    ''' </summary>
    Public Shared Function BuildRows(ByVal reader As AssemblyReader) As List(Of String)
        Dim rows As New List(Of String)
        ' A reader whose image was never parsed keeps TypeDefs as Nothing, and then no rows are
        ' built at all.
        If reader.TypeDefs Is Nothing Then Return rows
        Dim owner As String = Nothing
        For i As Integer = 0 To reader.TypeDefs.Count - 1
            Dim record = reader.TypeDefs(i).Row
            ' Rows are 1-based and the token carries the table number in its top byte, matching
            ' reflection's MetadataToken as the tests check, so the first TypeDef row gives
            ' &H02000001.
            Dim token As Integer = reader.MakeToken(2, i + 1)
            Dim name As String = Nothing
            ' TypeNames holds the full dotted name when it has one; otherwise the bare Name from
            ' #Strings is used.
            If Not reader.TypeNames.TryGetValue(token, name) Then name = ReadName(reader, record.Name)
            rows.Add("02  " & name & "|" & Words(New AssemblyReader.TypeFlags(record.Flags), TypeWords) & "=" & token)
        Next
        For i As Integer = 0 To reader.Fields.Count - 1
            Dim record = reader.Fields(i).Row
            Dim token As Integer = reader.MakeToken(4, i + 1)
            ' TypeNames also maps a field or method token to its owner's name. A member with no
            ' entry gets an empty owner, so its row shows a bare leading dot.
            If Not reader.TypeNames.TryGetValue(token, owner) Then owner = ""
            ' Field and method attributes are 2-byte values in the metadata, so only the low 16
            ' bits reach the decoder.
            rows.Add("04  " & owner & "." & ReadName(reader, record.Name) & "|" & Words(New AssemblyReader.FieldFlags(record.Flags And &HFFFF), FieldWords) & "=" & token)
        Next
        For i As Integer = 0 To reader.Methods.Count - 1
            Dim record = reader.Methods(i).Row
            Dim token As Integer = reader.MakeToken(6, i + 1)
            Dim params As String = Nothing
            If Not reader.TypeNames.TryGetValue(token, owner) Then owner = ""
            ' A method with no parameter names leaves params as Nothing, which concatenates as
            ' empty text.
            reader.ParamNames.TryGetValue(token, params)
            ' Method rows have no number prefix and are framed by bars. Splitting the part before
            ' "=" on "|" therefore gives five pieces: empty, flags, owner.name, parameters and
            ' empty. ShowBody reads the third.
            rows.Add("|" & Words(New AssemblyReader.MethodFlags(record.Flags And &HFFFF), MethodWords) & "|" & owner & "." & ReadName(reader, record.Name) & "|" & params & "|=" & token)
        Next
        For i As Integer = 0 To reader.Params.Count - 1
            rows.Add("08  " & ReadName(reader, reader.Params(i).Row.Name) & "=" & reader.MakeToken(8, i + 1))
        Next
        For i As Integer = 0 To reader.Properties.Count - 1
            ' Property rows are labelled 23, the decimal form of table &H17.
            rows.Add("23  " & ReadName(reader, reader.Properties(i).Row.Name) & "=" & reader.MakeToken(&H17, i + 1))
        Next
        Return rows
    End Function

    ''' <summary>
    ''' The #Strings entry at the index, up to its NUL. A name that can't be read is left empty,
    ''' and its error message is added to Errors on its own line.
    ''' </summary>
    Private Shared Function ReadName(ByVal reader As AssemblyReader, ByVal index As Integer) As String
        Try
            ' index is a byte offset into the #Strings heap, so the entry starts at the heap's
            ' file offset plus index. For example, a heap at &H1000 and index &H20 start at
            ' &H1020, and a NUL at &H1025 gives a 5-character name.
            Dim start As Integer = reader.Streams(reader.StringsIndex).Header.Offset + index
            ' With no NUL after start, IndexOf returns -1, the count goes negative and GetString
            ' throws, which lands in the Catch below.
            Return System.Text.Encoding.ASCII.GetString(reader.Image, start, Array.IndexOf(reader.Image, CByte(0), start) - start)
        Catch ex As Exception
            ' Errors keeps growing across calls, so one unreadable heap can add a line for every
            ' name read from it.
            reader.Errors &= ex.Message & vbCrLf
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The words of the flag structure's fields that are True, in declaration order.
    ''' </summary>
    Private Shared Function Words(ByVal flags As Object, ByVal names As String()) As String
        Dim fields = flags.GetType().GetFields()
        ' GetFields promises no order, so the fields are sorted by metadata token to follow
        ' declaration order, which is what lines them up with the word arrays.
        Array.Sort(fields, Function(a, b) a.MetadataToken.CompareTo(b.MetadataToken))
        Dim result As New List(Of String)
        For i As Integer = 0 To fields.Length - 1
            ' Every field goes through CBool, so a flags structure is read as holding only Boolean
            ' fields.
            If CBool(fields(i).GetValue(flags)) Then result.Add(names(i))
        Next
        Return String.Join(" ", result)
    End Function

    ''' <summary>
    ''' Shows the body of the double-clicked method row as hex bytes.
    ''' </summary>
    Private Sub ShowBody(ByVal sender As Object, ByVal e As EventArgs)
        If list.SelectedItem Is Nothing Then Return
        ' The text after "=" is the row's token, written in decimal by BuildRows.
        Dim parts As String() = list.SelectedItem.ToString().Split("="c)
        Dim token As Integer = CInt(parts(1))
        Dim body As Byte() = Nothing
        ' Only tokens whose top byte is 6, the method rows, are looked up. A method with no stored
        ' body, or any other row, does nothing.
        If token >> 24 = 6 AndAlso reader.MethodBodies.TryGetValue(token, body) Then
            ' Bytes show as space-separated hex pairs, such as "2A 00", and the caption is the
            ' owner.name piece of the method row.
            CustomScrollableMessageBox.ShowMessage(BitConverter.ToString(body).Replace("-", " "), parts(0).Split("|"c)(2))
        End If
    End Sub
End Class
