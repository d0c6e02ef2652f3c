''' <summary>
''' The main window: opens an assembly through HHHHH156 and lists its rows, coloured by their
''' flags, in a CustomColorCheckedListBox.
''' </summary>
Public Class MainForm
    Inherits System.Windows.Forms.Form

    Private Shared ReadOnly TypeWords As String() = {"PrivateScope", "Private", "FamANDAssem", "Assembly", "Family", "FamORAssem", "Public", "MaskAccess", "Concrete", "Sealed", "Abstract", "Class", "ValueType", "SpecialName", "BeforeFieldInit", "Enum", "Struct", "Delegate", "Unknown", "InitLocal", "ValidManagedModule"}
    Private Shared ReadOnly FieldWords As String() = {"CompilerControlled", "Private", "FamANDAssem", "Assembly", "Family", "FamORAssem", "Public", "Static", "InitOnly", "Literal", "NotSerialized", "ReuseSlot", "RTSpecialName", "HasFieldMarshal", "PinvokeImpl", "HasDefault", "HasFieldRVA"}
    Private Shared ReadOnly MethodWords As String() = {"Public", "Private", "Protected", "Internal", "ReuseSlot", "RTSpecialName", "PinvokeImpl", "HasSecurity", "RequireSecObject", "UnmanagedExport", "Synchronized", "HaveImportTable"}

    Private ReadOnly reader As New HHHHH156()
    Private ReadOnly list As New CustomColorCheckedListBox()

    Public Sub New()
        Me.Text = "WELDEVIA"
        Me.Size = New System.Drawing.Size(900, 600)
        list.Dock = System.Windows.Forms.DockStyle.Fill
        AddHandler list.DoubleClick, AddressOf ShowBody

        Dim menu As New System.Windows.Forms.MenuStrip()
        menu.Items.Add("Save", Nothing, Sub() reader.HHHHHH46())
        menu.Items.Add("Errors", Nothing, Sub() CustomScrollableMessageBox.ShowMessage(reader.HHHHH258, "Errors"))
        menu.Items.Add("Strings", Nothing, Sub() CustomScrollableMessageBox.ShowMessage(String.Join(vbCrLf, reader.HHHHH301.Values), "Strings"))

        Me.Controls.Add(list)
        Me.Controls.Add(menu)
        Me.MainMenuStrip = menu
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        reader.HHHHHH45()
        list.Items.AddRange(BuildRows(reader).ToArray())
    End Sub

    ''' <summary>
    ''' One list row for each TypeDef, Field, MethodDef, Param and Property row, each ended by "="
    ''' and the row's token.
    ''' </summary>
    Public Shared Function BuildRows(ByVal reader As HHHHH156) As List(Of String)
        Dim rows As New List(Of String)
        If reader.HHHHH281 Is Nothing Then Return rows
        Dim owner As String = Nothing
        For i As Integer = 0 To reader.HHHHH281.Count - 1
            Dim xs = reader.HHHHH281(i).IStructure
            Dim token As Integer = reader.HHHHHH30(2, i + 1)
            Dim name As String = Nothing
            If Not reader.HHHHH302.TryGetValue(token, name) Then name = ReadName(reader, xs.Name)
            rows.Add("02  " & name & "|" & Words(New HHHHH156.HHHHH243(xs.Flags), TypeWords) & "=" & token)
        Next
        For i As Integer = 0 To reader.HHHHH282.Count - 1
            Dim xs = reader.HHHHH282(i).IStructure
            Dim token As Integer = reader.HHHHHH30(4, i + 1)
            If Not reader.HHHHH302.TryGetValue(token, owner) Then owner = ""
            rows.Add("04  " & owner & "." & ReadName(reader, xs.Name) & "|" & Words(New HHHHH156.HHHHH244(xs.Flags And &HFFFF), FieldWords) & "=" & token)
        Next
        For i As Integer = 0 To reader.HHHHH283.Count - 1
            Dim xs = reader.HHHHH283(i).IStructure
            Dim token As Integer = reader.HHHHHH30(6, i + 1)
            Dim params As String = Nothing
            If Not reader.HHHHH302.TryGetValue(token, owner) Then owner = ""
            reader.HHHHH305.TryGetValue(token, params)
            rows.Add("|" & Words(New HHHHH156.HHHHH242(xs.Flags And &HFFFF), MethodWords) & "|" & owner & "." & ReadName(reader, xs.Name) & "|" & params & "|=" & token)
        Next
        For i As Integer = 0 To reader.HHHHH285.Count - 1
            rows.Add("08  " & ReadName(reader, reader.HHHHH285(i).IStructure.Name) & "=" & reader.HHHHHH30(8, i + 1))
        Next
        For i As Integer = 0 To reader.HHHHH288.Count - 1
            rows.Add("23  " & ReadName(reader, reader.HHHHH288(i).IStructure.Name) & "=" & reader.HHHHHH30(&H17, i + 1))
        Next
        Return rows
    End Function

    ''' <summary>
    ''' The #Strings entry at the index, up to its NUL. A name that can't be read is left empty,
    ''' and its error message is added to HHHHH258 on its own line.
    ''' </summary>
    Private Shared Function ReadName(ByVal reader As HHHHH156, ByVal index As Integer) As String
        Try
            Dim start As Integer = reader.HHHHH266(reader.HHHHH272).SS.Offset + index
            Return System.Text.Encoding.ASCII.GetString(reader.HHHHH259, start, Array.IndexOf(reader.HHHHH259, CByte(0), start) - start)
        Catch ex As Exception
            reader.HHHHH258 &= ex.Message & vbCrLf
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The words of the flag structure's fields that are True, in declaration order.
    ''' </summary>
    Private Shared Function Words(ByVal flags As Object, ByVal names As String()) As String
        Dim fields = flags.GetType().GetFields()
        Array.Sort(fields, Function(a, b) a.MetadataToken.CompareTo(b.MetadataToken))
        Dim result As New List(Of String)
        For i As Integer = 0 To fields.Length - 1
            If CBool(fields(i).GetValue(flags)) Then result.Add(names(i))
        Next
        Return String.Join(" ", result)
    End Function

    ''' <summary>
    ''' Shows the body of the double-clicked method row as hex bytes.
    ''' </summary>
    Private Sub ShowBody(ByVal sender As Object, ByVal e As EventArgs)
        If list.SelectedItem Is Nothing Then Return
        Dim parts As String() = list.SelectedItem.ToString().Split("="c)
        Dim token As Integer = CInt(parts(1))
        Dim body As Byte() = Nothing
        If token >> 24 = 6 AndAlso reader.HHHHH300.TryGetValue(token, body) Then
            CustomScrollableMessageBox.ShowMessage(BitConverter.ToString(body).Replace("-", " "), parts(0).Split("|"c)(2))
        End If
    End Sub
End Class
