' Turns raw metadata table rows held in Image into readable names, keyed by the token that
' MakeToken builds from a table number (2 for type rows, 4 for field rows, 6 for method rows) and
' a 1-based row. ReadTypeNames fills TypeNames with nested names (Enclosing.Nested),
' namespace-qualified type names and, for each field and method, the simple name of its declaring
' type; for fields it also records the owner's flags and token. ReadParamNames joins each method's
' parameter names. Every name is read from the string heap at Streams(StringsIndex) plus the row's
' offset, taking at most 100 bytes and cutting at the first NUL. The table lists, Streams and all
' dictionaries must be filled or created before either method runs.
Partial Public Class AssemblyReader
    ''' <summary>
    ''' Collects messages only from failures in the nested-class pass, one per line.
    ''' </summary>
    Public Errors As String
    Public Image As Byte()
    Public Streams As StreamEntry()
    ''' <summary>
    ''' Position in Streams of the string heap that every Name offset points into.
    ''' </summary>
    Public StringsIndex As Integer
    Public TypeDefs As ArrayList
    Public Methods As ArrayList
    Public Params As ArrayList
    Public NestedClasses As ArrayList
    ''' <summary>
    ''' Holds type names under type tokens and, under field and method tokens, the declaring type's
    ''' simple name.
    ''' </summary>
    Public TypeNames As Dictionary(Of Integer, String)
    Public FieldOwnerFlags As Dictionary(Of Integer, UInteger)
    Public FieldOwners As Dictionary(Of Integer, UInteger)
    Public ParamNames As Dictionary(Of Integer, String)

    Public Sub ReadTypeNames()
        For i = 0 To NestedClasses.Count - 1
            Dim nestedRow = NestedClasses(i).Row
            Try
                Dim embClassName As String = System.Text.Encoding.ASCII.GetString(Image, Streams(StringsIndex).Header.Offset + TypeDefs(nestedRow.NestedClass - 1).Row.Name, 100).Split(Chr(0))(0)
                Dim enclosingClassName As String = System.Text.Encoding.ASCII.GetString(Image, Streams(StringsIndex).Header.Offset + TypeDefs(nestedRow.EnclosingClass - 1).Row.Name, 100).Split(Chr(0))(0)

                Dim outStr As String = ""
                ' Nested and enclosing fields are 1-based row numbers, hence the -1 when indexing
                ' TypeDefs.
                Dim outID = MakeToken(2, nestedRow.NestedClass)

                If nestedRow.EnclosingClass > 0 Then
                    outStr = enclosingClassName & "." & embClassName
                End If

                Dim tStr As String = ""
                ' If the token already has a name, the enclosing name is prefixed to it rather
                ' than replacing it.
                If TypeNames.TryGetValue(outID, tStr) Then
                    TypeNames(outID) = enclosingClassName & "." & tStr
                Else
                    TypeNames.Add(outID, outStr)
                End If


            Catch ex As Exception
                Errors &= ex.Message & vbCrLf
            End Try
        Next

        ' Runs after the nested pass, so a type with a namespace has its nested-pass name
        ' overwritten.
        For i = 0 To TypeDefs.Count - 1
            Dim typeDef = TypeDefs(i).Row
            Dim className As String = System.Text.Encoding.ASCII.GetString(Image, Streams(StringsIndex).Header.Offset + typeDef.Name, 100).Split(Chr(0))(0)
            Dim namespaceName As String = ""
            Try
                namespaceName = System.Text.Encoding.ASCII.GetString(Image, Streams(StringsIndex).Header.Offset + typeDef.TypeNamespace, 100).Split(Chr(0))(0)
            Catch ex As Exception
            End Try

            ' Only namespaces of two or more characters qualify the name.
            If namespaceName.Length > 1 Then
                className = namespaceName & "." & className
                ' ID is used as a zero-based row, so +1 gives the 1-based row in the token.
                Dim iID = MakeToken(2, TypeDefs(i).ID + 1)
                Dim tStr As String = ""
                If TypeNames.TryGetValue(iID, tStr) Then
                    TypeNames(iID) = className
                Else
                    TypeNames.Add(iID, className)
                End If
            End If
        Next

        Try
            For i = 0 To TypeDefs.Count - 1
                Dim typeDef = TypeDefs(i).Row
                ' Each row's range ends where the next row's starts; the last row's runs to the
                ' end of the Field and MethodDef tables.
                Dim nextTypeDef = If(i + 1 < TypeDefs.Count, TypeDefs(i + 1).Row, New With {.FieldList = Fields.Count + 1, .MethodList = Methods.Count + 1})
                Dim className As String = System.Text.Encoding.ASCII.GetString(Image, Streams(StringsIndex).Header.Offset + typeDef.Name, 100).Split(Chr(0))(0)
                Try

                    ' Example: FieldList 3 with the next row's 6 gives fields 3 to 5; equal values
                    ' give one pass that the If skips, so the type owns no fields.
                    For z As Integer = Math.Min(typeDef.FieldList, nextTypeDef.FieldList) To Math.Max(typeDef.FieldList, nextTypeDef.FieldList - 1)
                        Dim ID = MakeToken(4, z)
                        If (Not (typeDef.FieldList = nextTypeDef.FieldList)) Then
                            ' The name stored here has no namespace. Add throws on a repeated
                            ' token, which ends this type's field loop early.
                            TypeNames.Add(ID, className)
                            FieldOwnerFlags.Add(ID, typeDef.Flags)
                            Dim iID = MakeToken(2, i + 1)
                            FieldOwners.Add(ID, iID)
                        End If
                    Next

                Catch ex As Exception
                End Try
                Try
                    ' Same range rule as fields, using MethodList.
                    For z As Integer = Math.Min(typeDef.MethodList, nextTypeDef.MethodList) To Math.Max(typeDef.MethodList, nextTypeDef.MethodList - 1)
                        Dim ID = MakeToken(6, z)
                        If (Not (typeDef.MethodList = nextTypeDef.MethodList)) Then
                            TypeNames.Add(ID, className)
                        End If
                    Next

                Catch ex As Exception
                End Try

            Next
        Catch
        End Try
    End Sub

    Public Sub ReadParamNames()
        Try
            For i = 0 To Methods.Count - 1
                Dim methodDef = Methods(i).Row
                ' The last method's parameters run to the end of the Param table.
                Dim nextMethodDef = If(i + 1 < Methods.Count, Methods(i + 1).Row, New With {.ParamList = Params.Count + 1})
                Dim methodName As String = System.Text.Encoding.ASCII.GetString(Image, Streams(StringsIndex).Header.Offset + methodDef.Name, 100).Split(Chr(0))(0)
                Dim acc As String = ""
                Try
                    Dim ID = MakeToken(6, i + 1)
                    For z As Integer = Math.Min(methodDef.ParamList, nextMethodDef.ParamList) To Math.Max(methodDef.ParamList, nextMethodDef.ParamList - 1)
                        If (Not (methodDef.ParamList = nextMethodDef.ParamList)) Then
                            ' Param row numbers are 1-based, so z - 1 indexes the list.
                            Dim tStr = System.Text.Encoding.ASCII.GetString(Image, Streams(StringsIndex).Header.Offset + Params(z - 1).Row.Name, 100).Split(Chr(0))(0)
                            ' Unnamed param rows are left out of the list.
                            If tStr.Length > 0 Then
                                acc &= ", " & tStr
                            End If
                        End If
                    Next

                    ' Strips the leading ", ": names a and b give ", a, b" then "a, b". With no
                    ' names, Substring throws and the method gets no entry.
                    acc = acc.Substring(2, acc.Length - 2)
                    ParamNames.Add(ID, acc)
                Catch ex As Exception
                End Try
            Next
        Catch
        End Try
    End Sub
End Class
