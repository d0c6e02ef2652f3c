Imports System.IO
Imports System.Runtime.InteropServices

Partial Public Class HHHHH156
    Public FileName As String
    ''' <summary>
    ''' HHHHH262 is subtracted from an RVA to get a file offset. HHHHH264 is the file offset of the
    ''' metadata root, and HHHHH265 is the file offset of the CLI header plus 20.
    ''' </summary>
    Public HHHHH261, HHHHH262, HHHHH263, HHHHH264, HHHHH265 As Integer
    Public HHHHH267 As HHHHH159
    Public HHHHH268 As HHHHH160
    ''' <summary>
    ''' HHHHH269 holds SectionAlignment. HHHHH270 holds FileAlignment, or SizeOfHeaders when
    ''' FileAlignment is 0x200.
    ''' </summary>
    Public HHHHH269 As Integer
    Public HHHHH270 As Integer

    Public HHHHH273 As Boolean

    Public HHHHH280 As ArrayList
    Public HHHHH282 As ArrayList
    Public HHHHH284 As ArrayList
    Public HHHHH286 As ArrayList
    Public HHHHH287 As ArrayList
    Public HHHHH288 As ArrayList
    Public HHHHH289 As ArrayList
    Public HHHHH290 As ArrayList
    Public HHHHH292 As ArrayList
    Public HHHHH293 As ArrayList
    Partial Public Structure HHHHH242
    End Structure
    ''' <summary>
    ''' Keyed by HHHHHH30(6, row number). When a key repeats, the first body stored is kept.
    ''' </summary>
    Public HHHHH300 As Dictionary(Of Integer, Byte())
    Public HHHHH301 As Dictionary(Of Integer, String)
    ''' <summary>
    ''' Parses the loaded image into the lists and dictionaries. The dictionaries must already
    ''' exist, because they are only cleared here. The clearing happens even when no file is loaded.
    ''' </summary>
    Public Sub HHHHHH44()
        Me.HHHHH300.Clear()
        Me.HHHHH301.Clear()
        Me.HHHHH302.Clear()
        Me.HHHHH303.Clear()
        Me.HHHHH305.Clear()
        Me.HHHHH304.Clear()
        If Not (IsNothing(Me.HHHHH259)) Then
            ' Only the text after the last dot is compared, without regard to case. A name with no
            ' dot is compared whole.
            If (Me.FileName.Split(".")(Me.FileName.Split(".").Length - 1).ToLower() = "dll") Then
                Me.HHHHH273 = True
            Else
                Me.HHHHH273 = False
            End If
            Me.HHHHH280 = New ArrayList
            Me.HHHHH281 = New ArrayList
            Me.HHHHH282 = New ArrayList
            Me.HHHHH283 = New ArrayList
            Me.HHHHH284 = New ArrayList
            Me.HHHHH285 = New ArrayList
            Me.HHHHH286 = New ArrayList
            Me.HHHHH287 = New ArrayList
            Me.HHHHH288 = New ArrayList
            Me.HHHHH289 = New ArrayList
            Me.HHHHH290 = New ArrayList
            Me.HHHHH291 = New ArrayList
            Me.HHHHH292 = New ArrayList
            Me.HHHHH293 = New ArrayList

            ' HHHHH160 is read at the offset taken from the field PE of the first header, so the
            ' order of these two reads matters.
            Me.HHHHH267 = Me.HHHHHH13(New HHHHH159(), 0)
            Me.HHHHH268 = Me.HHHHHH13(New HHHHH160(), Me.HHHHH267.PE)
            Dim t As Integer = 0
            Dim T1 As Integer

            'ImageOptionalHeader\Magic
            If Me.HHHHH268.HHHHH350 <> &H8664 Then
                T1 = Me.HHHHH268.HHHHH350
            End If
            ' The word at 60 is the offset of the PE signature. Adding 4 for the signature and 20
            ' for the file header gives the start of the optional header. Any magic other than
            ' 0x10B is treated as PE32+, whose data directories start 16 bytes later.
            If BitConverter.ToInt16(Me.HHHHH259, BitConverter.ToInt32(Me.HHHHH259, 60) + 24) <> &H10B Then
                t = 16
            End If

            Dim T2 As Integer = BitConverter.ToInt32(Me.HHHHH259, 60) + 24
            ' At optional header offsets 32 and 36 lie SectionAlignment and FileAlignment.
            Me.HHHHH269 = BitConverter.ToInt32(Me.HHHHH259, T2 + 32)
            Me.HHHHH270 = BitConverter.ToInt32(Me.HHHHH259, T2 + 36)

            ' Offset 60 of the optional header is SizeOfHeaders in both PE32 and PE32+.
            If Me.HHHHH270 = &H200 Then
                Me.HHHHH270 = BitConverter.ToInt32(Me.HHHHH259, T2 + 36 + 24)
            End If

            ' This is a first estimate that assumes the first section starts at SectionAlignment
            ' in memory and at HHHHH270 in the file. For example, 0x2000 - 0x200 gives 0x1E00, so
            ' RVA 0x2050 maps to file offset 0x250.
            Me.HHHHH262 = Me.HHHHH269 - Me.HHHHH270

            'COR20/Directory
            ' PE-32 size = 208, PE-64 size = 224
            'Entries = 15
            'RVA + 4 = size
            T2 = T2 + 208 + t
            ' T2 now points at data directory entry 14, the CLI header. Its second dword is the
            ' size. A size of zero means there is no managed metadata, and the lists stay empty.
            If (BitConverter.ToInt32(Me.HHHHH259, T2 + 4) > 0) Then
                ' The value from HHHHHH18 replaces the estimate whenever the two differ.
                If (Me.HHHHH262 <> Me.HHHHHH18()) Then
                    Me.HHHHH262 = Me.HHHHHH18()
                End If
                T2 = BitConverter.ToInt32(Me.HHHHH259, T2) - Me.HHHHH262
                ' Within the CLI header, offset 8 holds the metadata directory and offset 20 holds
                ' the entry point token.
                Me.HHHHH265 = T2 + 12 + 8
                T2 = BitConverter.ToInt32(Me.HHHHH259, T2 + 8) - Me.HHHHH262
                Me.HHHHH264 = T2
                Me.HHHHHH22(0)
                Me.HHHHH266 = Me.HHHHHH20(T2)
                ' An empty stream array ends parsing here, and HHHHHH42 and HHHHHH43 are not
                ' called.
                If (Me.HHHHH266.Length <> 0) Then
                    Me.HHHHH263 = T2
                    Try
                        Dim TypeCount As Integer = 0
                        Dim FieldCount As Integer = 0
                        Dim EventCount As Integer = 0
                        Dim st As HHHHH171() = Me.HHHHHH21(T2)

                        ' Tables are laid out back to back in ID order, and T2 moves forward only
                        ' through the reads below. Every table ID that is present therefore needs
                        ' a case that reads all of its rows, even when the rows are thrown away.
                        ' Otherwise every later table is read from the wrong offset.
                        For h As Integer = 0 To st.Length - 1
                            Dim sh As HHHHH156.HHHHH171 = st(h)
                            Select Case sh.ID
                                Case &H0
                                    For r As Integer = 0 To sh.Rows - 1
                                        ' HHHHH261 picks the row layout. When a value has no case
                                        ' for a table, a1 stays Nothing. Marshal.SizeOf then
                                        ' throws, and the outer Catch stops parsing at that table.
                                        Select Case Me.HHHHH261
                                            Case 0, 4
                                                Me.HHHHHH13(New HHHHH173(), T2)
                                            Case 1
                                                Me.HHHHHH13(New HHHHH174(), T2)
                                            Case 5
                                                Me.HHHHHH13(New HHHHH175, T2)
                                        End Select
                                    Next
                                Case &H1
                                    For r As Integer = 0 To sh.Rows - 1
                                        Dim a1 As Object = Nothing
                                        Select Case Me.HHHHH261
                                            Case 0, 4
                                                a1 = Me.HHHHHH13(New HHHHH176(), T2)
                                            Case 1
                                                a1 = Me.HHHHHH13(New HHHHH177(), T2)
                                            Case 5
                                                a1 = Me.HHHHHH13(New HHHHH178(), T2)
                                        End Select
                                        ' The offset is expected to have moved past the row, so
                                        ' subtracting the row size gives the row's start. The
                                        ' stored index r is zero based.
                                        Me.HHHHH280.Add(New HHHHH245(T2 - Marshal.SizeOf(a1), Me.HHHHH266(Me.HHHHH272).SS.Offset, a1, r))
                                        FieldCount += 1
                                    Next
                                Case &H2
                                    For r As Integer = 0 To sh.Rows - 1
                                        Dim a1 As Object = Nothing
                                        Select Case Me.HHHHH261
                                            Case 0, 4
                                                a1 = Me.HHHHHH13(New HHHHH179(), T2)
                                            Case 1
                                                a1 = Me.HHHHHH13(New HHHHH180(), T2)
                                            Case 5
                                                a1 = Me.HHHHHH13(New HHHHH181(), T2)
                                        End Select

                                        Me.HHHHH281.Add(New HHHHH245(T2 - Marshal.SizeOf(a1), Me.HHHHH266(Me.HHHHH272).SS.Offset, a1, r))
                                        FieldCount += 1
                                    Next
                                Case &H4
                                    For r As Integer = 0 To sh.Rows - 1
                                        Dim a1 As Object = Nothing
                                        Select Case Me.HHHHH261
                                            Case 0
                                                a1 = Me.HHHHHH13(New HHHHH182(), T2)
                                            Case 1
                                                a1 = Me.HHHHHH13(New HHHHH183(), T2)
                                            Case 5
                                                a1 = Me.HHHHHH13(New HHHHH184(), T2)
                                            Case 4
                                                a1 = Me.HHHHHH13(New HHHHH185(), T2)
                                        End Select

                                        Me.HHHHH282.Add(New HHHHH245(T2 - Marshal.SizeOf(a1), Me.HHHHH266(Me.HHHHH272).SS.Offset, a1, r))
                                        EventCount += 1
                                    Next
                                Case &H6
                                    For r As Integer = 0 To sh.Rows - 1
                                        Dim a1 As Object = Nothing
                                        Select Case Me.HHHHH261
                                            Case 0
                                                a1 = Me.HHHHHH13(New HHHHH186(), T2)
                                            Case 1
                                                a1 = Me.HHHHHH13(New HHHHH187(), T2)
                                            Case 5
                                                a1 = Me.HHHHHH13(New HHHHH188(), T2)
                                            Case 4
                                                a1 = Me.HHHHHH13(New HHHHH189(), T2)
                                        End Select

                                        ' The row is added before its body is read, so a row stays
                                        ' listed even when reading its body fails.
                                        Me.HHHHH283.Add(New HHHHH245(T2 - Marshal.SizeOf(a1), Me.HHHHH266(Me.HHHHH272).SS.Offset, a1, r))

                                        Try
                                            ' a1 is late bound, so RVA is looked up at run time on
                                            ' whichever row type was read. The RVA is turned into
                                            ' a file offset the same way as the CLI header.
                                            Dim buf As Byte() = Me.HHHHHH36(CInt(a1.RVA - Me.HHHHH262))
                                            ' Metadata row numbers start at 1, hence r + 1.
                                            Dim key As Integer = Me.HHHHHH30(6, r + 1)
                                            Try
                                                ' Dictionary.Add throws on a repeated key. The empty
                                                ' Catch keeps the earlier body and continues.
                                                Me.HHHHH300.Add(key, buf)
                                            Catch ex As Exception

                                            End Try
                                            Try
                                                ' A failure here affects only this row. The body has
                                                ' already been stored above.
                                                Me.HHHHHH37(buf)
                                            Catch ex As Exception

                                            End Try
                                        Catch ex As Exception

                                        End Try

                                        TypeCount += 1
                                    Next
                                Case &H8
                                    For r As Integer = 0 To sh.Rows - 1
                                        Dim a1 As Object = Nothing
                                        Select Case Me.HHHHH261
                                            Case 0, 4
                                                a1 = Me.HHHHHH13(New HHHHH190(), T2)
                                            Case 1
                                                a1 = Me.HHHHHH13(New HHHHH191(), T2)
                                            Case 5
                                                a1 = Me.HHHHHH13(New HHHHH192(), T2)
                                        End Select

                                        Me.HHHHH285.Add(New HHHHH245(T2 - Marshal.SizeOf(a1), Me.HHHHH266(Me.HHHHH272).SS.Offset, a1, r))
                                        EventCount += 1
                                    Next
                                Case &H9
                                    For r As Integer = 0 To sh.Rows - 1
                                        ' This row is read only to move T2 past this table.
                                        Dim rec_Property As HHHHH193 = Me.HHHHHH13(New HHHHH193(), T2)
                                    Next
                                Case &HA
                                    For r As Integer = 0 To sh.Rows - 1
                                        Dim a1 As Object = Nothing
                                        Select Case Me.HHHHH261
                                            Case 0
                                                a1 = Me.HHHHHH13(New HHHHH194(), T2)
                                            Case 5
                                                a1 = Me.HHHHHH13(New HHHHH196(), T2)
                                            Case 4
                                                a1 = Me.HHHHHH13(New HHHHH197(), T2)
                                            Case Else
                                                a1 = Me.HHHHHH13(New HHHHH195(), T2)
                                        End Select

                                        Me.HHHHH286.Add(New HHHHH245(T2 - Marshal.SizeOf(a1), Me.HHHHH266(Me.HHHHH272).SS.Offset, a1, r))

                                    Next
                                Case &HB
                                    For r As Integer = 0 To sh.Rows - 1
                                        Select Case Me.HHHHH261
                                            Case 4
                                                Me.HHHHHH13(New HHHHH199(), T2)
                                            Case Else
                                                Me.HHHHHH13(New HHHHH198(), T2)
                                        End Select

                                    Next
                                Case &HC
                                    For r As Integer = 0 To sh.Rows - 1
                                        Dim a1 As Object = Nothing
                                        Select Case Me.HHHHH261
                                            Case 0
                                                a1 = Me.HHHHHH13(New HHHHH200(), T2)
                                            Case 4
                                                a1 = Me.HHHHHH13(New HHHHH202(), T2)
                                            Case Else
                                                a1 = Me.HHHHHH13(New HHHHH201(), T2)
                                        End Select

                                        Me.HHHHH287.Add(New HHHHH245(T2 - Marshal.SizeOf(a1), Me.HHHHH266(Me.HHHHH272).SS.Offset, a1, r))

                                    Next
                                Case &HD
                                    For r As Integer = 0 To sh.Rows - 1
                                        Select Case Me.HHHHH261
                                            Case 4
                                                Me.HHHHHH13(New HHHHH204(), T2)
                                            Case Else
                                                Me.HHHHHH13(New HHHHH203(), T2)
                                        End Select
                                    Next
                                Case &HE
                                    For r As Integer = 0 To sh.Rows - 1
                                        Dim z As HHHHH205 = Me.HHHHHH13(New HHHHH205(), T2)
                                    Next
                                Case &HF
                                    For r As Integer = 0 To sh.Rows - 1
                                        Dim z As HHHHH206 = Me.HHHHHH13(New HHHHH206(), T2)
                                    Next
                                Case &H10
                                    ' FieldLayout rows: a 4-byte offset and a 2-byte Field index.
                                    T2 += sh.Rows * 6
                                Case &H11
                                    For r As Integer = 0 To sh.Rows - 1
                                        Select Case Me.HHHHH261
                                            Case 4
                                                Me.HHHHHH13(New HHHHH208(), T2)
                                            Case Else
                                                Me.HHHHHH13(New HHHHH207(), T2)
                                        End Select
                                    Next
                                Case &H12
                                    For r As Integer = 0 To sh.Rows - 1
                                        Dim rec_TypeSpec As HHHHH209 = Me.HHHHHH13(New HHHHH209(), T2)
                                    Next
                                Case &H14
                                    For r As Integer = 0 To sh.Rows - 1
                                        Select Case Me.HHHHH261
                                            Case 0, 4
                                                Me.HHHHHH13(New HHHHH210(), T2)
                                            Case Else
                                                Me.HHHHHH13(New HHHHH211(), T2)
                                        End Select
                                    Next
                                Case &H15
                                    For r As Integer = 0 To sh.Rows - 1
                                        Dim rec_Method As HHHHH212 = Me.HHHHHH13(New HHHHH212(), T2)
                                    Next
                                Case &H17
                                    For r As Integer = 0 To sh.Rows - 1
                                        Dim aj As Object = Nothing
                                        Select Case Me.HHHHH261
                                            Case 0
                                                aj = Me.HHHHHH13(New HHHHH213(), T2)
                                            Case 4
                                                aj = Me.HHHHHH13(New HHHHH215(), T2)
                                            Case Else
                                                aj = Me.HHHHHH13(New HHHHH214(), T2)
                                        End Select

                                        Me.HHHHH288.Add(New HHHHH245(T2 - Marshal.SizeOf(aj), Me.HHHHH266(Me.HHHHH272).SS.Offset, aj, r))

                                    Next
                                Case &H18
                                    For r As Integer = 0 To sh.Rows - 1
                                        Dim ap As Object = Me.HHHHHH13(New HHHHH216(), T2)
                                        Me.HHHHH289.Add(New HHHHH245(T2 - Marshal.SizeOf(ap), Me.HHHHH266(Me.HHHHH272).SS.Offset, ap, r))
                                    Next
                                Case &H19
                                    For r As Integer = 0 To sh.Rows - 1
                                        Dim rec_MemberRef As HHHHH217 = Me.HHHHHH13(New HHHHH217(), T2)

                                    Next
                                Case &H1A
                                    For r As Integer = 0 To sh.Rows - 1
                                        Select Case Me.HHHHH261
                                            Case 0, 4
                                                Me.HHHHHH13(New HHHHH218(), T2)
                                            Case Else
                                                Me.HHHHHH13(New HHHHH219(), T2)
                                        End Select
                                    Next
                                Case &H1B
                                    For r As Integer = 0 To sh.Rows - 1
                                        Select Case Me.HHHHH261
                                            Case 4
                                                Me.HHHHHH13(New HHHHH221(), T2)
                                            Case Else
                                                Me.HHHHHH13(New HHHHH220(), T2)
                                        End Select
                                    Next
                                Case &H1C
                                    For r As Integer = 0 To sh.Rows - 1
                                        Dim a1 As Object = Nothing
                                        Select Case Me.HHHHH261
                                            Case 0, 4
                                                a1 = Me.HHHHHH13(New HHHHH222(), T2)
                                            Case Else
                                                a1 = Me.HHHHHH13(New HHHHH223(), T2)
                                        End Select
                                        Me.HHHHH290.Add(New HHHHH245(T2 - Marshal.SizeOf(a1), Me.HHHHH266(Me.HHHHH272).SS.Offset, a1, r))
                                    Next
                                Case &H1D
                                    For r As Integer = 0 To sh.Rows - 1
                                        Dim a1 As HHHHH224 = Me.HHHHHH13(New HHHHH224(), T2)
                                    Next
                                Case &H20
                                    For r As Integer = 0 To sh.Rows - 1
                                        Select Case Me.HHHHH261
                                            Case 4
                                                Me.HHHHHH13(New HHHHH226(), T2)
                                            Case Else
                                                Me.HHHHHH13(New HHHHH225(), T2)
                                        End Select
                                    Next
                                Case &H23
                                    For r As Integer = 0 To sh.Rows - 1
                                        Select Case Me.HHHHH261
                                            Case 4
                                                Me.HHHHHH13(New HHHHH228(), T2)
                                            Case Else
                                                Me.HHHHHH13(New HHHHH227(), T2)
                                        End Select
                                    Next
                                Case &H26
                                    ' File rows: 4-byte flags, a #Strings name and a #Blob hash.
                                    T2 += sh.Rows * (4 + If((Me.HHHHH261 And 1) = 1, 4, 2) + If((Me.HHHHH261 And 4) = 4, 4, 2))
                                Case &H27
                                    ' ExportedType rows: 4-byte flags and TypeDefId, two #Strings
                                    ' names and a 2-byte Implementation index.
                                    T2 += sh.Rows * (10 + 2 * If((Me.HHHHH261 And 1) = 1, 4, 2))
                                Case &H28
                                    For r As Integer = 0 To sh.Rows - 1
                                        Me.HHHHHH13(New HHHHH229(), T2)
                                    Next
                                Case &H29
                                    For r As Integer = 0 To sh.Rows - 1
                                        Dim a1 As Object = Me.HHHHHH13(New HHHHH230(), T2)
                                        Me.HHHHH291.Add(New HHHHH245(T2 - Marshal.SizeOf(a1), Me.HHHHH266(Me.HHHHH272).SS.Offset, a1, r))
                                    Next
                                Case &H2A
                                    For r As Integer = 0 To sh.Rows - 1
                                        Dim a1 As Object = Me.HHHHHH13(New HHHHH231(), T2)
                                        Me.HHHHH292.Add(New HHHHH245(T2 - Marshal.SizeOf(a1), Me.HHHHH266(Me.HHHHH272).SS.Offset, a1, r))
                                    Next
                                Case &H2B
                                    For r As Integer = 0 To sh.Rows - 1
                                        Dim a1 As Object = Me.HHHHHH13(New HHHHH233(), T2)
                                        Me.HHHHH293.Add(New HHHHH245(T2 - Marshal.SizeOf(a1), Me.HHHHH266(Me.HHHHH272).SS.Offset, a1, r))
                                    Next
                            End Select
                        Next
                    Catch ex As Exception
                        Me.HHHHH258 &= ex.Message & vbCrLf
                    End Try
                    ' These calls run even when the table loop stopped early on an exception, so
                    ' they may see only part of the lists.
                    Me.HHHHHH42()
                    Me.HHHHHH43()
                End If
            End If
        End If
    End Sub

    Public Sub New()
        Me.HHHHH300 = New Dictionary(Of Integer, Byte())
        Me.HHHHH301 = New Dictionary(Of Integer, String)
        Me.HHHHH302 = New Dictionary(Of Integer, String)
        Me.HHHHH303 = New Dictionary(Of Integer, UInteger)
        Me.HHHHH304 = New Dictionary(Of Integer, UInteger)
        Me.HHHHH305 = New Dictionary(Of Integer, String)
    End Sub

    ''' <summary>
    ''' Reads a structure of the argument's type from HHHHH259 at the file offset and moves the
    ''' offset past it.
    ''' </summary>
    Public Function HHHHHH13(Of T)(ByVal s As T, ByRef offset As Integer) As T
        Dim size As Integer = Marshal.SizeOf(GetType(T))
        If offset < 0 OrElse offset + size > Me.HHHHH259.Length Then Throw New ArgumentOutOfRangeException("offset")
        Dim h As GCHandle = GCHandle.Alloc(Me.HHHHH259, GCHandleType.Pinned)
        Try
            s = CType(Marshal.PtrToStructure(IntPtr.Add(h.AddrOfPinnedObject(), offset), GetType(T)), T)
        Finally
            h.Free()
        End Try
        offset += size
        Return s
    End Function

    ''' <summary>
    ''' SectionRVA - PhysicalOffset of the section that holds the CLI header.
    ''' </summary>
    Public Function HHHHHH18() As Integer
        Dim pe As Integer = BitConverter.ToInt32(Me.HHHHH259, 60)
        Dim t As Integer = If(BitConverter.ToInt16(Me.HHHHH259, pe + 24) <> &H10B, 16, 0)
        Dim rva As Integer = BitConverter.ToInt32(Me.HHHHH259, pe + 24 + 208 + t)
        Dim ofs As Integer = pe + 24 + BitConverter.ToInt16(Me.HHHHH259, pe + 20)
        For i As Integer = 1 To Me.HHHHH268.NumberOfSections
            Dim sec As HHHHH164 = Me.HHHHHH13(New HHHHH164(), ofs)
            If rva >= sec.SectionRVA AndAlso rva < sec.SectionRVA + Math.Max(sec.VirtualSize, sec.PhysicalSize) Then
                Return sec.SectionRVA - sec.PhysicalOffset
            End If
        Next
        Return Me.HHHHH262
    End Function

    ''' <summary>
    ''' Reads the metadata root at the file offset and returns its stream headers, with each
    ''' stream's Offset made a file offset. Returns no streams when the signature is not BSJB.
    ''' </summary>
    Public Function HHHHHH20(ByVal rootOffset As Integer) As HHHHH170()
        Dim ofs As Integer = rootOffset
        Dim root As HHHHH166 = Me.HHHHHH13(New HHHHH166(), ofs)
        If root.HHHHH375 <> &H424A5342 Then Return New HHHHH170() {}
        ofs += root.iVersionString
        Dim header As HHHHH167 = Me.HHHHHH13(New HHHHH167(), ofs)
        Dim streams(header.iStreams - 1) As HHHHH170
        For i As Integer = 0 To header.iStreams - 1
            streams(i).ofs = ofs
            streams(i).BASE = rootOffset
            streams(i).SS = Me.HHHHHH13(New HHHHH168(), ofs)
            streams(i).SS.Offset += rootOffset
            Dim name As String = StreamName(streams(i))
            If name = "#Strings" Then Me.HHHHH272 = i
            ofs = streams(i).ofs + 8 + ((name.Length + 4) And Not 3)
        Next
        Return streams
    End Function

    Private Shared Function StreamName(ByVal stream As HHHHH170) As String
        Return System.Text.Encoding.ASCII.GetString(stream.SS.rcName).Split(Chr(0))(0)
    End Function

    ''' <summary>
    ''' Reads the "#~" stream's header and row counts and leaves the offset at the first row.
    ''' </summary>
    Public Function HHHHHH21(ByRef offset As Integer) As HHHHH171()
        For Each stream As HHHHH170 In Me.HHHHH266
            Dim name As String = StreamName(stream)
            If name = "#~" OrElse name = "#-" Then offset = stream.SS.Offset
        Next
        Dim header As HHHHH169 = Me.HHHHHH13(New HHHHH169(), offset)
        Me.HHHHH261 = header.HHHHH383
        Dim tables As New List(Of HHHHH171)
        For n As Integer = 0 To 63
            If (header.Valid(n \ 8) >> (n Mod 8) And 1) = 1 Then
                Dim count As HHHHH172 = Me.HHHHHH13(New HHHHH172(), offset)
                tables.Add(New HHHHH171 With {.ID = n, .Rows = CInt(count.Rows)})
            End If
        Next
        Return tables.ToArray()
    End Function

    Public Sub HHHHHH22(ByVal n As Integer)
        Me.HHHHH261 = n
        Me.HHHHH272 = n
    End Sub

    Public Function HHHHHH30(ByVal table As Integer, ByVal row As Integer) As Integer
        Return (table << 24) Or row
    End Function

    ''' <summary>
    ''' Copies the method body, header and code, that starts at the file offset.
    ''' </summary>
    Public Function HHHHHH36(ByVal fileOffset As Integer) As Byte()
        Dim first As Byte = Me.HHHHH259(fileOffset)
        Dim size As Integer
        Select Case first And 3
            Case 2
                size = 1 + (first >> 2)
            Case 3
                size = (BitConverter.ToUInt16(Me.HHHHH259, fileOffset) >> 12) * 4 + BitConverter.ToInt32(Me.HHHHH259, fileOffset + 4)
            Case Else
                Throw New InvalidDataException("No method body header at " & fileOffset)
        End Select
        Dim body(size - 1) As Byte
        Array.Copy(Me.HHHHH259, fileOffset, body, 0, size)
        Return body
    End Function

    ''' <summary>
    ''' Adds to HHHHH301 the "#US" text of each ldstr in the body, keyed by its token.
    ''' </summary>
    Public Sub HHHHHH37(ByVal body As Byte())
        Dim us As Integer = -1
        For Each stream As HHHHH170 In Me.HHHHH266
            If StreamName(stream) = "#US" Then us = stream.SS.Offset
        Next
        Dim i As Integer = If((body(0) And 3) = 2, 1, (BitConverter.ToUInt16(body, 0) >> 12) * 4)
        Do While i + 4 < body.Length
            If body(i) = &H72 AndAlso body(i + 4) = &H70 Then
                Dim token As Integer = BitConverter.ToInt32(body, i + 1)
                Dim pos As Integer = us + (token And &HFFFFFF)
                Dim length As Integer = Me.HHHHH259(pos)
                If (length And &H80) = 0 Then
                    pos += 1
                ElseIf (length And &HC0) = &H80 Then
                    length = ((length And &H3F) << 8) Or Me.HHHHH259(pos + 1)
                    pos += 2
                Else
                    length = ((length And &H1F) << 24) Or (CInt(Me.HHHHH259(pos + 1)) << 16) Or (CInt(Me.HHHHH259(pos + 2)) << 8) Or Me.HHHHH259(pos + 3)
                    pos += 4
                End If
                Me.HHHHH301(token) = System.Text.Encoding.Unicode.GetString(Me.HHHHH259, pos, Math.Max(length - 1, 0))
                i += 5
            Else
                i += 1
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Always returns Nothing. Parsing runs only when the optional header magic is 0x10B or 0x20B.
    ''' For any other magic, the bytes are loaded but the lists are left as they were.
    ''' </summary>
    Public Function HHHHHH45() As Object
        Dim fName As New OpenFileDialog
        fName.Filter = "*.exe & *.dll|*.exe;*.dll"
        fName.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.System)
        ' Several files can be selected, but only FileName, the first of them, is used.
        fName.Multiselect = True
        ' Cancelling ends the whole application through End, not just this call.
        If fName.ShowDialog <> DialogResult.OK Then
            End
        End If
        If fName.FileName.Trim().Length <> 0 Then
            Me.FileName = fName.FileName
            Me.HHHHH259 = File.ReadAllBytes(fName.FileName)
            ' A file shorter than 64 bytes makes BitConverter throw here, after FileName and the
            ' bytes have already been replaced.
            Dim t = BitConverter.ToInt32(Me.HHHHH259, 60) + 24
            Select Case BitConverter.ToInt16(Me.HHHHH259, t)

                Case &H10B, &H20B
                    Me.HHHHHH44()
                    Return Nothing
            End Select
            Return Nothing
        End If
        Return Nothing
    End Function

    Public Sub HHHHHH46()
        ' Saving is skipped unless the image is longer than 0x64 (100) bytes.
        If Me.HHHHH259.Length > &H64 Then
            Dim dlg As New SaveFileDialog
            dlg.Filter = "*.exe & *.dll|*.exe;*.dll"
            dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.System)
            ' The loaded path is offered as the default name, so accepting the dialog unchanged
            ' overwrites the source file.
            dlg.FileName = Me.FileName
            If dlg.ShowDialog = DialogResult.OK Then
                If dlg.FileName.Trim().Length <> 0 Then
                    File.WriteAllBytes(dlg.FileName, Me.HHHHH259)
                End If
            End If
        End If
    End Sub

End Class
