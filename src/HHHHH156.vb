Partial Public Class HHHHH156
    Public HHHHH258 As String
    Public HHHHH259 As Byte()
    Public HHHHH266 As HHHHH170()
    Public HHHHH272 As Integer
    Public HHHHH281 As ArrayList
    Public HHHHH283 As ArrayList
    Public HHHHH285 As ArrayList
    Public HHHHH291 As ArrayList
    Public HHHHH302 As Dictionary(Of Integer, String)
    Public HHHHH303 As Dictionary(Of Integer, UInteger)
    Public HHHHH304 As Dictionary(Of Integer, UInteger)
    Public HHHHH305 As Dictionary(Of Integer, String)

    Public Sub HHHHHH42()
        For i = 0 To HHHHH291.Count - 1
            Dim xs = HHHHH291(i).IStructure
            Try
                ' Names are read as up to 100 ASCII bytes and cut at the first NUL, so longer
                ' names are truncated.
                Dim embClassName As String = System.Text.Encoding.ASCII.GetString(HHHHH259, HHHHH266(HHHHH272).SS.Offset + HHHHH281(xs.NestedClass - 1).IStructure.Name, 100).Split(Chr(0))(0)
                Dim enclosingClassName As String = System.Text.Encoding.ASCII.GetString(HHHHH259, HHHHH266(HHHHH272).SS.Offset + HHHHH281(xs.EnclosingClass - 1).IStructure.Name, 100).Split(Chr(0))(0)

                Dim outStr As String = ""
                Dim outID = HHHHHH30(2, xs.NestedClass)
                Dim outEnclosedID = HHHHHH30(2, xs.EnclosingClass)

                If xs.EnclosingClass > 0 Then
                    outStr = enclosingClassName & "." & embClassName
                End If

                Dim tStr As String = ""
                ' When an entry already exists, the enclosing name is put in front of it, so
                ' deeper nesting builds a longer dotted name.
                If HHHHH302.TryGetValue(outID, tStr) Then
                    HHHHH302(outID) = enclosingClassName & "." & tStr
                Else
                    HHHHH302.Add(outID, outStr)
                End If


            Catch ex As Exception
                ' Each error message is appended on its own line.
                HHHHH258 &= ex.Message & vbCrLf
            End Try
        Next

        For i = 0 To HHHHH281.Count - 1
            Dim xs = HHHHH281(i).IStructure
            Dim className As String = System.Text.Encoding.ASCII.GetString(HHHHH259, HHHHH266(HHHHH272).SS.Offset + xs.Name, 100).Split(Chr(0))(0)
            Dim enclosingName As String = ""
            Try
                enclosingName = System.Text.Encoding.ASCII.GetString(HHHHH259, HHHHH266(HHHHH272).SS.Offset + xs.T1, 100).Split(Chr(0))(0)
                ' Keeps every part of a dotted name; for example, "A.B.C.D" stays "A.B.C.D".
                If enclosingName.Length > 2 Then
                    Dim tempStr = enclosingName.Split(".")
                    enclosingName = ""
                    enclosingName = String.Join(".", tempStr)
                End If

            Catch ex As Exception
            End Try

            If enclosingName.Length > 1 Then
                className = enclosingName & "." & className
                Dim iID = HHHHHH30(2, HHHHH281(i).ID + 1)
                Dim tStr As String = ""
                If HHHHH302.TryGetValue(iID, tStr) Then
                    ' Overwrites any nested name stored by the first loop.
                    HHHHH302(iID) = className
                Else
                    HHHHH302.Add(iID, className)
                End If
            End If
        Next

        Try
            For i = 0 To HHHHH281.Count - 1
                Dim xs1 = HHHHH281(i).IStructure
                ' Each row's range ends where the next row's starts; the last row's runs to the
                ' end of the Field and MethodDef tables.
                Dim xs2 = If(i + 1 < HHHHH281.Count, HHHHH281(i + 1).IStructure, New With {.T3 = HHHHH282.Count + 1, .T4 = HHHHH283.Count + 1})
                Dim className As String = System.Text.Encoding.ASCII.GetString(HHHHH259, HHHHH266(HHHHH272).SS.Offset + xs1.Name, 100).Split(Chr(0))(0)
                Try

                    ' Each row owns the list rows from its own start up to one before the next
                    ' row's start; for example, starts 5 and 8 give rows 5, 6 and 7. Equal starts
                    ' mean no rows.
                    For z As Integer = Math.Min(xs1.T3, xs2.T3) To Math.Max(xs1.T3, xs2.T3 - 1)
                        Dim ID = HHHHHH30(4, z)
                        If (Not (xs1.T3 = xs2.T3)) Then
                            ' Add throws on a key that is already present, and the Catch then
                            ' drops the rest of this row's range.
                            HHHHH302.Add(ID, className)
                            HHHHH303.Add(ID, xs1.Flags)
                            Dim iID = HHHHHH30(2, i + 1)
                            HHHHH304.Add(ID, iID)
                        End If
                    Next

                Catch ex As Exception
                End Try
                Try
                    For z As Integer = Math.Min(xs1.T4, xs2.T4) To Math.Max(xs1.T4, xs2.T4 - 1)
                        Dim ID = HHHHHH30(6, z)
                        If (Not (xs1.T4 = xs2.T4)) Then
                            HHHHH302.Add(ID, className)
                        End If
                    Next

                Catch ex As Exception
                End Try

            Next
        Catch
        End Try
    End Sub

    Public Sub HHHHHH43()
        Try
            For i = 0 To HHHHH283.Count - 1
                Dim xs1 = HHHHH283(i).IStructure
                Dim xs2 = If(i + 1 < HHHHH283.Count, HHHHH283(i + 1).IStructure, New With {.ParamList = HHHHH285.Count + 1})
                Dim className As String = System.Text.Encoding.ASCII.GetString(HHHHH259, HHHHH266(HHHHH272).SS.Offset + xs1.Name, 100).Split(Chr(0))(0)
                Dim acc As String = ""
                Try
                    Dim ID = HHHHHH30(6, i + 1)
                    For z As Integer = Math.Min(xs1.ParamList, xs2.ParamList) To Math.Max(xs1.ParamList, xs2.ParamList - 1)
                        If (Not (xs1.ParamList = xs2.ParamList)) Then
                            Dim tStr = System.Text.Encoding.ASCII.GetString(HHHHH259, HHHHH266(HHHHH272).SS.Offset + HHHHH285(z - 1).IStructure.Name, 100).Split(Chr(0))(0)
                            ' Parameters with empty names are left out of the list.
                            If tStr.Length > 0 Then
                                acc &= ", " & tStr
                            End If
                        End If
                    Next

                    ' Strips the leading ", ". If no parameter had a name, acc is empty, Substring
                    ' throws, and nothing is added for this method.
                    acc = acc.Substring(2, acc.Length - 2)
                    HHHHH305.Add(ID, acc)
                Catch ex As Exception
                End Try
            Next
        Catch
        End Try
    End Sub
End Class
