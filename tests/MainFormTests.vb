''' <summary>
''' Checks that BuildRows yields one row per metadata row in its row layouts. It runs first against
''' the program's own image, then against the assembly defining Uri, where some names fail to read
''' but their rows must still appear.
''' </summary>
Public Class MainFormTests
    <Fact>
    Public Sub RowsListTypesFieldsMethodsParamsAndProperties()
        Dim rows = MainForm.BuildRows(OwnImage.Read())

        Dim showMessage = GetType(CustomScrollableMessageBox).GetMethod("ShowMessage").MetadataToken
        Dim methodRow = rows.Single(Function(row) row.EndsWith("=" & showMessage))
        Dim fields = methodRow.Split("="c)(0).Split("|"c)
        ' The leading "|" and trailing "|=" of a method row make five pieces.
        Assert.Equal(5, fields.Length)
        Assert.Equal("CustomScrollableMessageBox.ShowMessage", fields(2))
        Assert.Equal("message, caption", fields(3))

        Assert.Contains("02  WELDEVIA.CustomScrollableMessageBox|Private Concrete Class=" & GetType(CustomScrollableMessageBox).MetadataToken, rows)
        Assert.Contains(rows, Function(row) row.StartsWith("04  CustomColorCheckedListBox._displayText|Private="))
        Assert.Contains(rows, Function(row) row.StartsWith("08  caption="))
        Assert.Contains(rows, Function(row) row.StartsWith("23  DisplayText="))
    End Sub

    <Fact>
    Public Sub NamesThatCannotBeReadLeaveEveryRowListed()
        Dim reader = OwnImage.Read(fileName:=GetType(Uri).Assembly.Location)
        Dim errors = reader.Errors

        Dim rows = MainForm.BuildRows(reader)

        ' A change in Errors shows that some names failed, and the count shows that each of those
        ' rows was still added.
        Assert.NotEqual(errors, reader.Errors)
        Assert.Equal(reader.TypeDefs.Count + reader.Fields.Count + reader.Methods.Count + reader.Params.Count + reader.Properties.Count, rows.Count)
        Assert.Contains("02  System.Uri|", rows.Single(Function(row) row.EndsWith("=" & GetType(Uri).MetadataToken)))
    End Sub
End Class
