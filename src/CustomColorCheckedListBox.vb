' Owner-draws each entry of a checked list box by splitting the item's text into pipe-separated
' fields and painting them as colored segments. OnDrawItem picks a background from keywords found
' in the second field. It then lets the base class paint the checkbox with selection and focus
' bits cleared. Finally it repaints everything right of the first 18 pixels and draws its own
' segments there. Items with five or more fields show namespace, type, member and bracketed member
' type; shorter ones are read as a two-digit kind code and a name separated by two spaces.
Imports System.Windows.Forms
Imports System.Drawing

Public Class CustomColorCheckedListBox
    Inherits CheckedListBox


    Sub New()

    End Sub

    ''' <summary>
    ''' Backing value returned by ToString; it stays Nothing until DisplayText is set.
    ''' </summary>
    Dim _displayText As String
    Property DisplayText() As String
        Get
            Return _displayText
        End Get
        Set(ByVal value As String)
            _displayText = value
        End Set
    End Property



    ''' <summary>
    ''' Returns DisplayText instead of the base description, so anything that formats this control
    ''' as text gets that value, possibly Nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return DisplayText
    End Function


    ''' <summary>
    ''' Paints one item in three layers: a full-width fill in the chosen background, then the base
    ''' drawing of checkbox and default text, then a second fill from x+18 that hides the default
    ''' text before the parsed segments go on top. Each drawing step sits in its own Try, so a
    ''' failure in one segment leaves the others drawn.
    ''' </summary>
    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        ' Skips the request with index -1 that arrives for an empty list, and any index past the
        ' current item count.
        If e.Index >= 0 AndAlso e.Index < Items.Count Then


            ' These are the defaults when no keyword matches. The two background values are always
            ' set together, so checked and unchecked unselected items share one color.
            Dim selectedBackColor As Color = Color.LightBlue
            Dim uncheckedBackColor As Color = Color.LightBlue
            Dim selectedForeColor As Color = Color.Yellow
            Dim uncheckedForeColor As Color = Color.Black
            Dim selectedItemColor As Color = Color.White

            ' Falls back to an empty string if the item's ToString throws.
            Dim text As String = ""
            Try
                text = Items(e.Index).ToString()
            Catch ex As Exception
            End Try

            ' Starts as the full text and is replaced by the first pipe field below.
            Dim Namespace1 As String = text
            Dim TypeName As String = ""
            Dim MemberName As String = ""
            Dim MemberType As String = ""

            Try
                ' Keeps only what precedes the first "=", so for "A|B|C|D|E=x" the "x" is never
                ' drawn.
                text = text.Split(New Char() {"="c})(0)
            Catch ex As Exception
            End Try

            Dim parts As String()
            Try
                ' Fields are read by position. An index past the end throws and is caught, so
                ' missing fields keep their empty defaults: "N|T" gives Namespace1 "N", TypeName
                ' "T", and empty MemberName and MemberType.
                parts = text.Split(New Char() {"|"c})
                Try
                    Namespace1 = parts(0)
                Catch ex As Exception

                End Try
                Try
                    TypeName = parts(1)
                Catch ex As Exception

                End Try
                Try
                    MemberName = parts(2)
                Catch ex As Exception

                End Try
                Try
                    MemberType = parts(3)
                    ' An empty fourth field is shown as the word Nothing; a missing fourth field
                    ' stays empty.
                    If MemberType.Length < 1 Then
                        MemberType = "Nothing"
                    End If
                Catch ex As Exception

                End Try

                Dim IsPublic As Boolean = False
                Dim IsPrivate As Boolean = False
                Dim IsStatic As Boolean = False
                Dim IsAssembly As Boolean = False
                Dim IsFamily As Boolean = False
                Dim IsImport As Boolean = False
                Dim IsGeneric As Boolean = False
                Dim IsSpecialName As Boolean = False
                Dim IsSerializable As Boolean = False
                Dim IsAbstract As Boolean = False
                Dim IsCOMObject As Boolean = False
                Dim IsInitOnly As Boolean = False
                Dim IsLiteral As Boolean = False
                Dim IsNotSerialized As Boolean = False
                Dim IsPinvokeImpl As Boolean = False
                Dim IsVirtual As Boolean = False
                Dim IsFinal As Boolean = False
                Dim IsHideBySig As Boolean = False
                Dim IsConstructor As Boolean = False


                ' Splitting on a keyword gives more than one piece exactly when TypeName contains
                ' it, so each check is a case-sensitive substring test.
                If TypeName.Split(New String() {"Static"}, StringSplitOptions.None).Length > 1 Then
                    IsStatic = True
                End If
                If TypeName.Split(New String() {"Public"}, StringSplitOptions.None).Length > 1 Then
                    IsPublic = True
                End If
                If TypeName.Split(New String() {"Private"}, StringSplitOptions.None).Length > 1 Then
                    IsPrivate = True
                End If
                If TypeName.Split(New String() {"Assembly"}, StringSplitOptions.None).Length > 1 Then
                    IsAssembly = True
                End If
                If TypeName.Split(New String() {"Family"}, StringSplitOptions.None).Length > 1 Then
                    IsFamily = True
                End If
                If TypeName.Split(New String() {"Import"}, StringSplitOptions.None).Length > 1 Then
                    IsImport = True
                End If
                If TypeName.Split(New String() {"Generic"}, StringSplitOptions.None).Length > 1 Then
                    IsGeneric = True
                End If
                If TypeName.Split(New String() {"SpecialName"}, StringSplitOptions.None).Length > 1 Then
                    IsSpecialName = True
                End If
                If TypeName.Split(New String() {"Serializable"}, StringSplitOptions.None).Length > 1 Then
                    IsSerializable = True
                End If
                If TypeName.Split(New String() {"Abstract"}, StringSplitOptions.None).Length > 1 Then
                    IsAbstract = True
                End If
                If TypeName.Split(New String() {"COMObject"}, StringSplitOptions.None).Length > 1 Then
                    IsCOMObject = True
                End If
                If TypeName.Split(New String() {"InitOnly"}, StringSplitOptions.None).Length > 1 Then
                    IsInitOnly = True
                End If
                If TypeName.Split(New String() {"Literal"}, StringSplitOptions.None).Length > 1 Then
                    IsLiteral = True
                End If
                If TypeName.Split(New String() {"NotSerialized"}, StringSplitOptions.None).Length > 1 Then
                    IsNotSerialized = True
                End If
                If TypeName.Split(New String() {"PinvokeImpl"}, StringSplitOptions.None).Length > 1 Then
                    IsPinvokeImpl = True
                End If
                If TypeName.Split(New String() {"Virtual"}, StringSplitOptions.None).Length > 1 Then
                    IsVirtual = True
                End If
                If TypeName.Split(New String() {"Final"}, StringSplitOptions.None).Length > 1 Then
                    IsFinal = True
                End If
                If TypeName.Split(New String() {"HideBySig"}, StringSplitOptions.None).Length > 1 Then
                    IsHideBySig = True
                End If
                If TypeName.Split(New String() {"Constructor"}, StringSplitOptions.None).Length > 1 Then
                    IsConstructor = True
                End If
                ' Later matches overwrite earlier ones, so precedence rises through Public,
                ' Private, Static, Generic or COMObject, then Constructor or Final. For example,
                ' "Public Static Final" ends LightCoral.
                If IsPublic Then
                    selectedBackColor = Color.AntiqueWhite
                    uncheckedBackColor = Color.AntiqueWhite
                End If
                If IsPrivate Then
                    selectedBackColor = Color.LightSkyBlue
                    uncheckedBackColor = Color.LightSkyBlue
                End If
                If IsStatic Then
                    selectedBackColor = Color.GreenYellow
                    uncheckedBackColor = Color.GreenYellow
                End If
                If (IsGeneric Or IsCOMObject) Then
                    selectedBackColor = Color.PaleVioletRed
                    uncheckedBackColor = Color.PaleVioletRed
                End If
                If (IsConstructor Or IsFinal) Then
                    selectedBackColor = Color.LightCoral
                    uncheckedBackColor = Color.LightCoral
                End If
            Catch ex As Exception

            End Try

            Dim selected As Boolean = (e.State And DrawItemState.Selected) = DrawItemState.Selected
            Dim isChecked As Boolean = GetItemChecked(e.Index)

            Dim backColor As Color = selectedBackColor
            Dim foreColor As Color = uncheckedForeColor

            ' A selected item gets Yellow behind and White in front whatever the keywords.
            ' Otherwise the keyword background is used with Black text.
            If selected Then
                backColor = selectedForeColor
                foreColor = selectedItemColor
            ElseIf isChecked Then
                backColor = uncheckedBackColor
            End If

            ' Fills the whole row, including the left strip where the base class then draws the
            ' checkbox.
            Using br As New SolidBrush(backColor)
                e.Graphics.FillRectangle(br, e.Bounds)
            End Using

            ' Selected and Focus are cleared before calling the base, so it draws with the colors
            ' above instead of its own highlight and focus rectangle.
            Dim state = (e.State And Not DrawItemState.Selected) And Not DrawItemState.Focus
            Dim args As New System.Windows.Forms.DrawItemEventArgs(e.Graphics, e.Font, e.Bounds, e.Index, state, foreColor, backColor)
            MyBase.OnDrawItem(args)

            ' Five or more pipe fields select the detailed layout. Four or fewer, including an
            ' item with no pipe, select the kind-code layout.
            If parts.Length > 4 Then

                ' Repaints all but the leftmost 18 pixels, where the checkbox was drawn, hiding
                ' the base's plain text.
                e.Graphics.FillRectangle(New SolidBrush(backColor), New Rectangle(e.Bounds.X + 18, e.Bounds.Y,
                                        e.Bounds.Width - 18,
                                        e.Bounds.Height))


                ' Segments are laid out left to right. Each one is offset from x+18 by the
                ' measured width of the concatenated text drawn before it.
                e.Graphics.DrawString(Namespace1, e.Font, New SolidBrush(Color.Black), e.Bounds.X + 18, e.Bounds.Y)
                Try
                    Dim s As SizeF = e.Graphics.MeasureString(Namespace1, e.Font)
                    e.Graphics.DrawString(TypeName, e.Font, New SolidBrush(Color.Blue), e.Bounds.X + 18 + s.Width, e.Bounds.Y)
                Catch ex As Exception
                End Try


                Try
                    Try
                        ' Only the first and last dot-separated parts are drawn, the last in bold:
                        ' "System.IO.File" shows "System" then bold "File". With no dot, both
                        ' parts are the whole name.
                        Dim sp = MemberName.Split(New Char() {"."c})
                        Dim sp1 = sp(0)
                        Dim sp2 = sp(sp.Length - 1)
                        Try
                            Dim s As SizeF = e.Graphics.MeasureString(Namespace1 & TypeName, e.Font)
                            e.Graphics.DrawString(sp1, e.Font, New SolidBrush(Color.Black), e.Bounds.X + 18 + s.Width, e.Bounds.Y)
                        Catch ex As Exception
                        End Try
                        Try
                            Dim s As SizeF = e.Graphics.MeasureString(Namespace1 & TypeName & sp1, e.Font)
                            e.Graphics.DrawString(sp2, New Font(e.Font, e.Font.Style Or FontStyle.Bold), New SolidBrush(Color.Black), e.Bounds.X + 18 + s.Width, e.Bounds.Y)
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception
                        ' Runs only if splitting or indexing throws; the whole member name is then
                        ' drawn in plain style.
                        Dim s As SizeF = e.Graphics.MeasureString(Namespace1 & TypeName, e.Font)
                        e.Graphics.DrawString(MemberName, e.Font, New SolidBrush(Color.Black), e.Bounds.X + 18 + s.Width, e.Bounds.Y)
                    End Try
                Catch ex As Exception
                End Try
                Try
                    ' The bracket is placed after the width of the full MemberName, not after the
                    ' two parts actually drawn.
                    Dim s As SizeF = e.Graphics.MeasureString(Namespace1 & TypeName & MemberName, e.Font)
                    e.Graphics.DrawString("[", e.Font, New SolidBrush(Color.Red), e.Bounds.X + 18 + s.Width, e.Bounds.Y)
                Catch ex As Exception
                End Try

                Try
                    ' The extra "(" in the measured text leaves room after the red "[" before the
                    ' member type.
                    Dim s As SizeF = e.Graphics.MeasureString(Namespace1 & TypeName & MemberName & "(", e.Font)
                    e.Graphics.DrawString("" & MemberType & "" & "", e.Font, New SolidBrush(Color.BlueViolet), e.Bounds.X + 18 + s.Width, e.Bounds.Y)
                Catch ex As Exception
                End Try

                Try
                    ' The measure adds "()" and then pulls back 4 pixels, so "]" lands just after
                    ' the member type.
                    Dim s As SizeF = e.Graphics.MeasureString(Namespace1 & TypeName & MemberName & MemberType & "()", e.Font)
                    e.Graphics.DrawString("]", e.Font, New SolidBrush(Color.Red), e.Bounds.X + 18 + s.Width - 4, e.Bounds.Y)
                Catch ex As Exception
                End Try

            Else


                e.Graphics.FillRectangle(New SolidBrush(backColor), New Rectangle(e.Bounds.X + 18, e.Bounds.Y,
                                        e.Bounds.Width - 18,
                                        e.Bounds.Height))
                Dim typename1 = ""
                Dim membername1 = ""
                Try
                    ' The first field is expected as a kind code, two spaces, then a name: "04
                    ' Count" gives "Field" and "Count". Without two spaces, reading the second
                    ' piece throws. In that case typename1 keeps the whole field with no code
                    ' replaced, and membername1 stays empty.
                    typename1 = Namespace1.Split(New String() {"  "}, StringSplitOptions.None)(0)
                    membername1 = Namespace1.Split(New String() {"  "}, StringSplitOptions.None)(1)
                    ' Replace works on substrings anywhere in the code, so any code containing
                    ' "02" changes too and may then fall to Case Else.
                    typename1 = typename1.Replace("02", "Type")
                    typename1 = typename1.Replace("04", "Field")
                    typename1 = typename1.Replace("08", "Param")
                    typename1 = typename1.Replace("23", "Property")
                Catch ex As Exception

                End Try
                ' Rebuilt with the readable label so the later offsets measure the text as it is
                ' actually drawn.
                Namespace1 = typename1 + "  " + membername1
                Select Case typename1
                    Case "Type"
                        Try
                            ' The kind label uses a per-kind color, partly transparent (alpha 100)
                            ' for Type, Field and Param. The name follows in black right after it.
                            e.Graphics.DrawString(typename1, e.Font, New SolidBrush(Color.FromArgb(100, 212, 30, 180)), e.Bounds.X + 18, e.Bounds.Y)
                            Dim s As SizeF = e.Graphics.MeasureString(typename1 & "", e.Font)
                            e.Graphics.DrawString(membername1, e.Font, New SolidBrush(Color.Black), e.Bounds.X + 18 + s.Width, e.Bounds.Y)
                        Catch ex As Exception
                        End Try
                    Case "Field"
                        Try
                            e.Graphics.DrawString(typename1, e.Font, New SolidBrush(Color.FromArgb(100, 23, 145, 145)), e.Bounds.X + 18, e.Bounds.Y)
                            Dim s As SizeF = e.Graphics.MeasureString(typename1 & "", e.Font)
                            e.Graphics.DrawString(membername1, e.Font, New SolidBrush(Color.Black), e.Bounds.X + 18 + s.Width, e.Bounds.Y)
                        Catch ex As Exception
                        End Try
                    Case "Param"
                        Try
                            e.Graphics.DrawString(typename1, e.Font, New SolidBrush(Color.FromArgb(100, 110, 40, 20)), e.Bounds.X + 18, e.Bounds.Y)
                            Dim s As SizeF = e.Graphics.MeasureString(typename1 & "", e.Font)
                            e.Graphics.DrawString(membername1, e.Font, New SolidBrush(Color.Black), e.Bounds.X + 18 + s.Width, e.Bounds.Y)
                        Catch ex As Exception
                        End Try
                    Case "Property"
                        Try
                            e.Graphics.DrawString(typename1, e.Font, New SolidBrush(Color.BlueViolet), e.Bounds.X + 18, e.Bounds.Y)
                            Dim s As SizeF = e.Graphics.MeasureString(typename1 & "", e.Font)
                            e.Graphics.DrawString(membername1, e.Font, New SolidBrush(Color.Black), e.Bounds.X + 18 + s.Width, e.Bounds.Y)
                        Catch ex As Exception
                        End Try
                    Case Else
                        Try
                            e.Graphics.DrawString(typename1, e.Font, New SolidBrush(Color.Black), e.Bounds.X + 18, e.Bounds.Y)
                            Dim s As SizeF = e.Graphics.MeasureString(typename1 & "", e.Font)
                            e.Graphics.DrawString(membername1, e.Font, New SolidBrush(Color.Black), e.Bounds.X + 18 + s.Width, e.Bounds.Y)
                        Catch ex As Exception
                        End Try
                End Select


                Try
                    ' A second field reading FLAGS, in any letter case and with any surrounding
                    ' spaces, is blanked instead of drawn.
                    If TypeName.Trim.ToUpper = "FLAGS" Then
                        TypeName = ""
                    End If
                    Dim s As SizeF = e.Graphics.MeasureString(Namespace1, e.Font)
                    e.Graphics.DrawString(TypeName, e.Font, New SolidBrush(Color.Blue), e.Bounds.X + 18 + s.Width, e.Bounds.Y)
                Catch ex As Exception
                End Try

                Try
                    Try
                        Dim sp = MemberName.Split(New Char() {"."c})
                        Dim sp1 = sp(0)
                        Dim sp2 = sp(sp.Length - 1)
                        ' For parameters and properties only the bold last dot-separated part of
                        ' the member name is shown.
                        If typename1 = "Param" OrElse typename1 = "Property" Then
                            sp1 = ""
                        End If
                        Try
                            Dim s As SizeF = e.Graphics.MeasureString(Namespace1 & TypeName, e.Font)
                            e.Graphics.DrawString(sp1, e.Font, New SolidBrush(Color.Black), e.Bounds.X + 18 + s.Width, e.Bounds.Y)
                        Catch ex As Exception
                        End Try
                        Try
                            Dim s As SizeF = e.Graphics.MeasureString(Namespace1 & TypeName & sp1, e.Font)
                            e.Graphics.DrawString(sp2, New Font(e.Font, e.Font.Style Or FontStyle.Bold), New SolidBrush(Color.Black), e.Bounds.X + 18 + s.Width, e.Bounds.Y)
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                        Dim s As SizeF = e.Graphics.MeasureString(Namespace1 & TypeName, e.Font)
                        e.Graphics.DrawString(MemberName, e.Font, New SolidBrush(Color.Black), e.Bounds.X + 18 + s.Width, e.Bounds.Y)
                    End Try
                Catch ex As Exception
                End Try

            End If
            ' This is drawn last so the fills above do not paint over the focus rectangle.
            If (e.State And DrawItemState.Focus) = DrawItemState.Focus Then
                e.DrawFocusRectangle()
            End If
        End If
    End Sub

End Class
