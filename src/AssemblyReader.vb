' Loads a .NET executable or library into a byte array, follows its PE headers to the CLI header
' and metadata root, and reads the metadata tables row by row into lists of TableRow objects.
' ParseImage drives the work. It reads the DOS and PE headers and derives RvaDelta to turn RVAs
' into file offsets. It then gets stream headers from ReadStreams and row counts from
' ReadTablesHeader, and moves one shared cursor through every table, with HeapSizes choosing each
' row layout. For each MethodDef row it copies the method body into MethodBodies and collects
' ldstr string literals into Literals. OpenFile sets FileName and Image before calling ParseImage,
' and SaveFile writes the current Image bytes to a chosen path.
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public Class AssemblyReader
    ''' <summary>
    ''' Set by OpenFile. ParseImage reads its extension to set IsDll, and SaveFile offers it as the
    ''' default save name.
    ''' </summary>
    Public FileName As String
    ''' <summary>
    ''' RvaDelta is subtracted from an RVA to get a file offset. MetadataRootOffset is the file offset of the
    ''' metadata root, and EntryPointTokenOffset is the file offset of the CLI header plus 20.
    ''' </summary>
    Public HeapSizes, RvaDelta, StreamsRootOffset, MetadataRootOffset, EntryPointTokenOffset As Integer
    ''' <summary>
    ''' Only its PE field is used here, to find where PeFileHeader starts.
    ''' </summary>
    Public DosHeader As ImageDosHeader
    ''' <summary>
    ''' Its NumberOfSections sets how many section headers CliSectionRvaDelta scans.
    ''' </summary>
    Public PeHeader As PeFileHeader
    ''' <summary>
    ''' FileAlignment holds SizeOfHeaders instead when the header's FileAlignment is 0x200.
    ''' </summary>
    Public SectionAlignment As Integer
    ''' <summary>
    ''' In ParseImage this value only feeds the first RvaDelta estimate, which CliSectionRvaDelta
    ''' usually replaces.
    ''' </summary>
    Public FileAlignment As Integer

    ''' <summary>
    ''' Decided from the file extension alone, not from any flag inside the PE headers.
    ''' </summary>
    Public IsDll As Boolean

    ''' <summary>
    ''' Each of these lists holds one TableRow per row of its metadata table, added in row order, so
    ''' list index i is metadata row i + 1. ParseImage replaces each list with a new empty one on
    ''' every run.
    ''' </summary>
    Public TypeRefs As ArrayList
    Public Fields As ArrayList
    Public HHHHH284 As ArrayList
    Public MemberRefs As ArrayList
    Public CustomAttributes As ArrayList
    Public Properties As ArrayList
    Public MethodSemantics As ArrayList
    Public ImplMaps As ArrayList
    Public GenericParams As ArrayList
    Public MethodSpecs As ArrayList
    ''' <summary>
    ''' Keyed by MakeToken(6, row number). When a key repeats, the first body stored is kept.
    ''' </summary>
    Public MethodBodies As Dictionary(Of Integer, Byte())
    ''' <summary>
    ''' Keyed by the full ldstr operand token, including its top byte. A token met again in a later
    ''' body overwrites the earlier entry.
    ''' </summary>
    Public Literals As Dictionary(Of Integer, String)
    ''' <summary>
    ''' Needs Image and FileName set first. When Image is Nothing, only the dictionaries are
    ''' cleared, and the lists keep whatever an earlier run left in them.
    ''' </summary>
    Public Sub ParseImage()
        ' The dictionaries are emptied before the Image check, so even a run that parses nothing
        ' leaves them empty.
        Me.MethodBodies.Clear()
        Me.Literals.Clear()
        Me.TypeNames.Clear()
        Me.FieldOwnerFlags.Clear()
        Me.ParamNames.Clear()
        Me.FieldOwners.Clear()
        If Not (IsNothing(Me.Image)) Then
            ' Compares the text after the last dot, lowercased, so "Lib.DLL" counts as a library.
            ' A name with no dot compares the whole name, and a null FileName makes Split throw.
            If (Me.FileName.Split(".")(Me.FileName.Split(".").Length - 1).ToLower() = "dll") Then
                Me.IsDll = True
            Else
                Me.IsDll = False
            End If
            ' New lists on each run keep a second parse from appending rows to the results of the
            ' first.
            Me.TypeRefs = New ArrayList
            Me.TypeDefs = New ArrayList
            Me.Fields = New ArrayList
            Me.Methods = New ArrayList
            Me.HHHHH284 = New ArrayList
            Me.Params = New ArrayList
            Me.MemberRefs = New ArrayList
            Me.CustomAttributes = New ArrayList
            Me.Properties = New ArrayList
            Me.MethodSemantics = New ArrayList
            Me.ImplMaps = New ArrayList
            Me.NestedClasses = New ArrayList
            Me.GenericParams = New ArrayList
            Me.MethodSpecs = New ArrayList

            ' PeFileHeader is read at the offset taken from the field PE of the first header, so the
            ' order of these two reads matters.
            Me.DosHeader = Me.ReadStructure(New ImageDosHeader(), 0)
            Me.PeHeader = Me.ReadStructure(New PeFileHeader(), Me.DosHeader.PE)
            ' The 16-byte shift is how much further the data directories sit in a PE32+ optional
            ' header than in a PE32 one.
            Dim pe32PlusShift As Integer = 0
            ' Offset 60 holds the PE header offset, and +24 skips the 4-byte signature and the
            ' 20-byte file header. The 16-bit magic there is 0x10B for PE32, and any other value
            ' is treated as PE32+.
            If BitConverter.ToInt16(Me.Image, BitConverter.ToInt32(Me.Image, 60) + 24) <> &H10B Then
                pe32PlusShift = 16
            End If

            ' cursor now marks the start of the optional header. SectionAlignment at +32 and
            ' FileAlignment at +36 sit at the same place in both PE32 and PE32+.
            Dim cursor As Integer = BitConverter.ToInt32(Me.Image, 60) + 24
            Me.SectionAlignment = BitConverter.ToInt32(Me.Image, cursor + 32)
            Me.FileAlignment = BitConverter.ToInt32(Me.Image, cursor + 36)

            If Me.FileAlignment = &H200 Then
                Me.FileAlignment = BitConverter.ToInt32(Me.Image, cursor + 36 + 24)
            End If

            ' This is a first estimate that assumes the first section starts at SectionAlignment
            ' in memory and at FileAlignment in the file. For example, 0x2000 - 0x200 gives 0x1E00, so
            ' RVA 0x2050 maps to file offset 0x250.
            Me.RvaDelta = Me.SectionAlignment - Me.FileAlignment

            'COR20/Directory
            ' PE-32 size = 208, PE-64 size = 224
            'Entries = 15
            'RVA + 4 = size
            cursor = cursor + 208 + pe32PlusShift
            ' cursor now points at data directory entry 14, the CLI header. Its second dword is the
            ' size. A size of zero means there is no managed metadata, and the lists stay empty.
            If (BitConverter.ToInt32(Me.Image, cursor + 4) > 0) Then
                ' The value from CliSectionRvaDelta, the section that holds the CLI header, replaces the estimate.
                Me.RvaDelta = Me.CliSectionRvaDelta()
                ' Reads the CLI header RVA from the directory entry and turns it into a file
                ' offset.
                cursor = BitConverter.ToInt32(Me.Image, cursor) - Me.RvaDelta
                ' The 20 skips the header's 4-byte size, two 2-byte runtime versions, the 8-byte
                ' metadata directory and the 4-byte flags: 4 + 2 + 2 + 8 + 4 = 20.
                Me.EntryPointTokenOffset = cursor + 12 + 8
                ' The metadata directory's RVA sits at CLI header + 8 and is converted with the
                ' same RvaDelta.
                cursor = BitConverter.ToInt32(Me.Image, cursor + 8) - Me.RvaDelta
                Me.MetadataRootOffset = cursor
                ' Resets both values before ReadStreams and ReadTablesHeader set them. If no
                ' stream is named "#Strings", StringsIndex stays 0 and stream 0's offset is what
                ' each TableRow gets.
                Me.SetHeapSizesAndStringsIndex(0)
                Me.Streams = Me.ReadStreams(cursor)
                ' An empty stream array ends parsing here, and ReadTypeNames and ReadParamNames are not
                ' called.
                If (Me.Streams.Length <> 0) Then
                    ' cursor still holds the metadata root offset here, because ReadStreams took
                    ' it ByVal.
                    Me.StreamsRootOffset = cursor
                    Try
                        ' cursor is passed ByRef. It comes back pointing at the first row of the
                        ' first table, just after the row-count array.
                        Dim tables As TableInfo() = Me.ReadTablesHeader(cursor)

                        ' Tables are laid out back to back in ID order, and cursor moves forward only
                        ' through the reads below. Every table ID that is present therefore needs
                        ' a case that reads all of its rows, even when the rows are thrown away.
                        ' Otherwise every later table is read from the wrong offset.
                        For h As Integer = 0 To tables.Length - 1
                            Dim tableEntry As AssemblyReader.TableInfo = tables(h)
                            ' ReadTablesHeader returns tables in ascending ID order, which matches
                            ' the order of the tables in the stream.
                            Select Case tableEntry.ID
                                Case &H0
                                    ' Module rows are read only to move cursor. No record is kept,
                                    ' so a HeapSizes value with no case here reads nothing and
                                    ' moves cursor nowhere, instead of throwing.
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        ' HeapSizes picks the row layout. When a value has no case
                                        ' for a table, record stays Nothing. Marshal.SizeOf then
                                        ' throws, and the outer Catch stops parsing at that table.
                                        Select Case Me.HeapSizes
                                            Case 0, 4
                                                Me.ReadStructure(New ModuleRow(), cursor)
                                            Case 1
                                                Me.ReadStructure(New ModuleRowWideStrings(), cursor)
                                            Case 5
                                                Me.ReadStructure(New ModuleRowWideStringsBlob, cursor)
                                        End Select
                                    Next
                                Case &H1
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Dim record As Object = Nothing
                                        Select Case Me.HeapSizes
                                            Case 0, 4
                                                record = Me.ReadStructure(New TypeRefRow(), cursor)
                                            Case 1
                                                record = Me.ReadStructure(New TypeRefRowWideStrings(), cursor)
                                            Case 5
                                                record = Me.ReadStructure(New TypeRefRowWideStringsBlob(), cursor)
                                        End Select
                                        ' ReadStructure has already moved cursor past the row, so
                                        ' subtracting the record's size gives the row's start. For
                                        ' example, a 6-byte row read at 0x400 leaves cursor at
                                        ' 0x406, and 0x406 - 6 = 0x400. The #Strings offset and
                                        ' the zero-based row index go along with it.
                                        Me.TypeRefs.Add(New TableRow(cursor - Marshal.SizeOf(record), Me.Streams(Me.StringsIndex).Header.Offset, record, r))
                                    Next
                                Case &H2
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Dim record As Object = Nothing
                                        Select Case Me.HeapSizes
                                            Case 0, 4
                                                record = Me.ReadStructure(New TypeDefRow(), cursor)
                                            Case 1
                                                record = Me.ReadStructure(New TypeDefRowWideStrings(), cursor)
                                            Case 5
                                                record = Me.ReadStructure(New TypeDefRowWideStringsBlob(), cursor)
                                        End Select

                                        Me.TypeDefs.Add(New TableRow(cursor - Marshal.SizeOf(record), Me.Streams(Me.StringsIndex).Header.Offset, record, r))
                                    Next
                                Case &H4
                                    ' Field has four layouts because its rows hold both a #Strings
                                    ' name and a #Blob signature. For TypeRef and TypeDef, value 4
                                    ' uses the same layout as 0.
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Dim record As Object = Nothing
                                        Select Case Me.HeapSizes
                                            Case 0
                                                record = Me.ReadStructure(New FieldRow(), cursor)
                                            Case 1
                                                record = Me.ReadStructure(New FieldRowWideStrings(), cursor)
                                            Case 5
                                                record = Me.ReadStructure(New FieldRowWideStringsBlob(), cursor)
                                            Case 4
                                                record = Me.ReadStructure(New FieldRowWideBlob(), cursor)
                                        End Select

                                        Me.Fields.Add(New TableRow(cursor - Marshal.SizeOf(record), Me.Streams(Me.StringsIndex).Header.Offset, record, r))
                                    Next
                                ' MethodDef rows also lead to a method body and to string
                                ' literals, read below for each row.
                                Case &H6
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Dim record As Object = Nothing
                                        Select Case Me.HeapSizes
                                            Case 0
                                                record = Me.ReadStructure(New MethodDefRow(), cursor)
                                            Case 1
                                                record = Me.ReadStructure(New MethodDefRowWideStrings(), cursor)
                                            Case 5
                                                record = Me.ReadStructure(New MethodDefRowWideStringsBlob(), cursor)
                                            Case 4
                                                record = Me.ReadStructure(New MethodDefRowWideBlob(), cursor)
                                        End Select

                                        Me.Methods.Add(New TableRow(cursor - Marshal.SizeOf(record), Me.Streams(Me.StringsIndex).Header.Offset, record, r))

                                        ' Any failure reading the body, such as an offset outside
                                        ' Image or a first byte with neither header form, is
                                        ' swallowed. The row stays in Methods but gets no
                                        ' MethodBodies entry.
                                        Try
                                            ' record is late bound, so RVA is looked up at run time on
                                            ' whichever row type was read. The RVA is turned into
                                            ' a file offset the same way as the CLI header.
                                            Dim buf As Byte() = Me.ReadMethodBody(CInt(record.RVA - Me.RvaDelta))
                                            ' The row number is one-based, so r = 0 gives
                                            ' MakeToken(6, 1) = 0x06000001.
                                            Dim key As Integer = Me.MakeToken(6, r + 1)
                                            Try
                                                Me.MethodBodies.Add(key, buf)
                                            Catch ex As Exception

                                            End Try
                                            ' A bad ldstr operand in one body drops only the
                                            ' literals after it in that body, and the row loop
                                            ' goes on.
                                            Try
                                                Me.ReadLiterals(buf)
                                            Catch ex As Exception

                                            End Try
                                        Catch ex As Exception

                                        End Try

                                    Next
                                Case &H8
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Dim record As Object = Nothing
                                        Select Case Me.HeapSizes
                                            Case 0, 4
                                                record = Me.ReadStructure(New ParamRow(), cursor)
                                            Case 1
                                                record = Me.ReadStructure(New ParamRowWideStrings(), cursor)
                                            Case 5
                                                record = Me.ReadStructure(New ParamRowWideStringsBlob(), cursor)
                                        End Select

                                        Me.Params.Add(New TableRow(cursor - Marshal.SizeOf(record), Me.Streams(Me.StringsIndex).Header.Offset, record, r))
                                    Next
                                Case &H9
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        ' This row is read only to move cursor past this table.
                                        Me.ReadStructure(New InterfaceImplRow(), cursor)
                                    Next
                                Case &HA
                                    ' Case Else catches 1 and any other value, such as ones with
                                    ' the wide #GUID bit set. So this table never leaves record as
                                    ' Nothing.
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Dim record As Object = Nothing
                                        Select Case Me.HeapSizes
                                            Case 0
                                                record = Me.ReadStructure(New MemberRefRow(), cursor)
                                            Case 5
                                                record = Me.ReadStructure(New MemberRefRowWideStringsBlob(), cursor)
                                            Case 4
                                                record = Me.ReadStructure(New MemberRefRowWideBlob(), cursor)
                                            Case Else
                                                record = Me.ReadStructure(New MemberRefRowWideStrings(), cursor)
                                        End Select

                                        Me.MemberRefs.Add(New TableRow(cursor - Marshal.SizeOf(record), Me.Streams(Me.StringsIndex).Header.Offset, record, r))

                                    Next
                                Case &HB
                                    ' Constant rows are read only to move cursor. Case Else means
                                    ' no HeapSizes value leaves cursor in place here.
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Select Case Me.HeapSizes
                                            Case 4
                                                Me.ReadStructure(New ConstantRowWideBlob(), cursor)
                                            Case Else
                                                Me.ReadStructure(New ConstantRow(), cursor)
                                        End Select

                                    Next
                                Case &HC
                                    ' As with MemberRef, Case Else sends every value other than 0
                                    ' and 4 to the wide-strings layout, so record is never
                                    ' Nothing.
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Dim record As Object = Nothing
                                        Select Case Me.HeapSizes
                                            Case 0
                                                record = Me.ReadStructure(New CustomAttributeRow(), cursor)
                                            Case 4
                                                record = Me.ReadStructure(New CustomAttributeRowWideBlob(), cursor)
                                            Case Else
                                                record = Me.ReadStructure(New CustomAttributeRowWideStrings(), cursor)
                                        End Select

                                        Me.CustomAttributes.Add(New TableRow(cursor - Marshal.SizeOf(record), Me.Streams(Me.StringsIndex).Header.Offset, record, r))

                                    Next
                                Case &HD
                                    ' FieldMarshal rows are read only to move cursor. Value 4
                                    ' alone picks the wide #Blob layout.
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Select Case Me.HeapSizes
                                            Case 4
                                                Me.ReadStructure(New FieldMarshalRowWideBlob(), cursor)
                                            Case Else
                                                Me.ReadStructure(New FieldMarshalRow(), cursor)
                                        End Select
                                    Next
                                Case &HE
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Me.ReadStructure(New DeclSecurityRow(), cursor)
                                    Next
                                Case &HF
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Me.ReadStructure(New ClassLayoutRow(), cursor)
                                    Next
                                ' A fixed 6 bytes per row. For example, 3 rows move cursor by 18
                                ' bytes.
                                Case &H10
                                    ' FieldLayout rows: a 4-byte offset and a 2-byte Field index.
                                    cursor += tableEntry.Rows * 6
                                Case &H11
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        ' StandAloneSig rows hold just a #Blob index, so only
                                        ' value 4 picks the wide layout.
                                        Select Case Me.HeapSizes
                                            Case 4
                                                Me.ReadStructure(New StandAloneSigRowWideBlob(), cursor)
                                            Case Else
                                                Me.ReadStructure(New StandAloneSigRow(), cursor)
                                        End Select
                                    Next
                                Case &H12
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Me.ReadStructure(New EventMapRow(), cursor)
                                    Next
                                Case &H14
                                    ' Event rows carry a #Strings name, so 0 and 4 share the
                                    ' narrow layout and every other value reads the wide one.
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Select Case Me.HeapSizes
                                            Case 0, 4
                                                Me.ReadStructure(New EventRow(), cursor)
                                            Case Else
                                                Me.ReadStructure(New EventRowWideStrings(), cursor)
                                        End Select
                                    Next
                                Case &H15
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Me.ReadStructure(New PropertyMapRow(), cursor)
                                    Next
                                Case &H17
                                    ' Property rows are kept. Value 4 picks the wide #Blob layout,
                                    ' and every other nonzero value picks wide strings.
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Dim record As Object = Nothing
                                        Select Case Me.HeapSizes
                                            Case 0
                                                record = Me.ReadStructure(New PropertyRow(), cursor)
                                            Case 4
                                                record = Me.ReadStructure(New PropertyRowWideBlob(), cursor)
                                            Case Else
                                                record = Me.ReadStructure(New PropertyRowWideStrings(), cursor)
                                        End Select

                                        Me.Properties.Add(New TableRow(cursor - Marshal.SizeOf(record), Me.Streams(Me.StringsIndex).Header.Offset, record, r))

                                    Next
                                Case &H18
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        ' MethodSemantics has a single layout whatever HeapSizes
                                        ' is.
                                        Dim record As Object = Me.ReadStructure(New MethodSemanticsRow(), cursor)
                                        Me.MethodSemantics.Add(New TableRow(cursor - Marshal.SizeOf(record), Me.Streams(Me.StringsIndex).Header.Offset, record, r))
                                    Next
                                Case &H19
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Me.ReadStructure(New MethodImplRow(), cursor)

                                    Next
                                Case &H1A
                                    ' ModuleRef rows hold only a #Strings name, so the #Blob bit
                                    ' plays no part here.
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Select Case Me.HeapSizes
                                            Case 0, 4
                                                Me.ReadStructure(New ModuleRefRow(), cursor)
                                            Case Else
                                                Me.ReadStructure(New ModuleRefRowWideStrings(), cursor)
                                        End Select
                                    Next
                                Case &H1B
                                    ' TypeSpec rows hold only a #Blob signature, so value 4 alone
                                    ' picks the wide layout.
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Select Case Me.HeapSizes
                                            Case 4
                                                Me.ReadStructure(New TypeSpecRowWideBlob(), cursor)
                                            Case Else
                                                Me.ReadStructure(New TypeSpecRow(), cursor)
                                        End Select
                                    Next
                                Case &H1C
                                    ' ImplMap rows are kept. Case Else means any value other than
                                    ' 0 and 4 uses wide strings.
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Dim record As Object = Nothing
                                        Select Case Me.HeapSizes
                                            Case 0, 4
                                                record = Me.ReadStructure(New ImplMapRow(), cursor)
                                            Case Else
                                                record = Me.ReadStructure(New ImplMapRowWideStrings(), cursor)
                                        End Select
                                        Me.ImplMaps.Add(New TableRow(cursor - Marshal.SizeOf(record), Me.Streams(Me.StringsIndex).Header.Offset, record, r))
                                    Next
                                Case &H1D
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Me.ReadStructure(New FieldRVARow(), cursor)
                                    Next
                                Case &H20
                                    ' Assembly and AssemblyRef rows below are read only to move
                                    ' cursor, and value 4 alone picks the wide #Blob layout.
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Select Case Me.HeapSizes
                                            Case 4
                                                Me.ReadStructure(New AssemblyRowWideBlob(), cursor)
                                            Case Else
                                                Me.ReadStructure(New AssemblyRow(), cursor)
                                        End Select
                                    Next
                                Case &H23
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Select Case Me.HeapSizes
                                            Case 4
                                                Me.ReadStructure(New AssemblyRefRowWideBlob(), cursor)
                                            Case Else
                                                Me.ReadStructure(New AssemblyRefRow(), cursor)
                                        End Select
                                    Next
                                ' Bit 0 of HeapSizes widens #Strings indexes and bit 2 widens
                                ' #Blob indexes. For example, HeapSizes 5 gives 4 + 4 + 4 = 12
                                ' bytes per row, and 0 gives 8.
                                Case &H26
                                    ' File rows: 4-byte flags, a #Strings name and a #Blob hash.
                                    cursor += tableEntry.Rows * (4 + If((Me.HeapSizes And 1) = 1, 4, 2) + If((Me.HeapSizes And 4) = 4, 4, 2))
                                ' For example, HeapSizes 1 gives 10 + 2 * 4 = 18 bytes per row,
                                ' and 0 gives 14.
                                Case &H27
                                    ' ExportedType rows: 4-byte flags and TypeDefId, two #Strings
                                    ' names and a 2-byte Implementation index.
                                    cursor += tableEntry.Rows * (10 + 2 * If((Me.HeapSizes And 1) = 1, 4, 2))
                                Case &H28
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Me.ReadStructure(New ManifestResourceRow(), cursor)
                                    Next
                                Case &H29
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        ' NestedClass, GenericParam and MethodSpec each read one
                                        ' fixed layout, so HeapSizes has no effect on them here.
                                        Dim record As Object = Me.ReadStructure(New NestedClassRow(), cursor)
                                        Me.NestedClasses.Add(New TableRow(cursor - Marshal.SizeOf(record), Me.Streams(Me.StringsIndex).Header.Offset, record, r))
                                    Next
                                Case &H2A
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Dim record As Object = Me.ReadStructure(New GenericParamRow(), cursor)
                                        Me.GenericParams.Add(New TableRow(cursor - Marshal.SizeOf(record), Me.Streams(Me.StringsIndex).Header.Offset, record, r))
                                    Next
                                Case &H2B
                                    For r As Integer = 0 To tableEntry.Rows - 1
                                        Dim record As Object = Me.ReadStructure(New MethodSpecRow(), cursor)
                                        Me.MethodSpecs.Add(New TableRow(cursor - Marshal.SizeOf(record), Me.Streams(Me.StringsIndex).Header.Offset, record, r))
                                    Next
                            End Select
                        Next
                    Catch ex As Exception
                        ' Parsing stops at the table that threw. Lists filled before that table
                        ' keep their rows, and the message is appended to Errors.
                        Me.Errors &= ex.Message & vbCrLf
                    End Try
                    ' These run even after a caught table error, so they may see partly filled
                    ' lists.
                    Me.ReadTypeNames()
                    Me.ReadParamNames()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The dictionaries are created here so that ParseImage's Clear calls work on the first run.
    ''' The ArrayList fields stay Nothing until ParseImage runs with an Image.
    ''' </summary>
    Public Sub New()
        Me.MethodBodies = New Dictionary(Of Integer, Byte())
        Me.Literals = New Dictionary(Of Integer, String)
        Me.TypeNames = New Dictionary(Of Integer, String)
        Me.FieldOwnerFlags = New Dictionary(Of Integer, UInteger)
        Me.FieldOwners = New Dictionary(Of Integer, UInteger)
        Me.ParamNames = New Dictionary(Of Integer, String)
    End Sub

    ''' <summary>
    ''' Reads a structure of the argument's type from Image at the file offset and moves the
    ''' offset past it.
    ''' </summary>
    Public Function ReadStructure(Of T)(ByVal s As T, ByRef offset As Integer) As T
        ' The range check uses the marshalled size of T, so a struct that would run past the end
        ' of Image throws ArgumentOutOfRangeException before any memory is read.
        Dim size As Integer = Marshal.SizeOf(GetType(T))
        If offset < 0 OrElse offset + size > Me.Image.Length Then Throw New ArgumentOutOfRangeException("offset")
        ' Pinning keeps the array from moving while PtrToStructure copies from its raw address.
        ' The Finally frees the handle even when the copy throws.
        Dim h As GCHandle = GCHandle.Alloc(Me.Image, GCHandleType.Pinned)
        Try
            ' Only the argument's type matters, because its value is replaced by the bytes read
            ' from Image.
            s = CType(Marshal.PtrToStructure(IntPtr.Add(h.AddrOfPinnedObject(), offset), GetType(T)), T)
        Finally
            h.Free()
        End Try
        ' The offset moves only after a successful read, and because it is ByRef the caller's
        ' cursor moves with it.
        offset += size
        Return s
    End Function

    ''' <summary>
    ''' SectionRVA - PhysicalOffset of the section that holds the CLI header.
    ''' </summary>
    Public Function CliSectionRvaDelta() As Integer
        Dim pe As Integer = BitConverter.ToInt32(Me.Image, 60)
        ' This is the same PE32 or PE32+ test as in ParseImage, so the directory offset below
        ' matches ParseImage's cursor.
        Dim pe32PlusShift As Integer = If(BitConverter.ToInt16(Me.Image, pe + 24) <> &H10B, 16, 0)
        Dim rva As Integer = BitConverter.ToInt32(Me.Image, pe + 24 + 208 + pe32PlusShift)
        ' The section table follows the optional header. pe + 20 holds the optional header's size,
        ' read from the file header's last 16-bit field.
        Dim ofs As Integer = pe + 24 + BitConverter.ToInt16(Me.Image, pe + 20)
        For i As Integer = 1 To Me.PeHeader.NumberOfSections
            Dim sec As ImageSectionHeader = Me.ReadStructure(New ImageSectionHeader(), ofs)
            ' The larger of the two sizes sets the section's extent. For example, SectionRVA
            ' 0x2000, size 0x1000 and PhysicalOffset 0x200 cover a CLI header at 0x2008 and return
            ' 0x2000 - 0x200 = 0x1E00.
            If rva >= sec.SectionRVA AndAlso rva < sec.SectionRVA + Math.Max(sec.VirtualSize, sec.PhysicalSize) Then
                Return sec.SectionRVA - sec.PhysicalOffset
            End If
        Next
        ' When no section holds the RVA, the current RvaDelta, ParseImage's estimate, is returned
        ' unchanged.
        Return Me.RvaDelta
    End Function

    ''' <summary>
    ''' Reads the metadata root at the file offset and returns its stream headers, with each
    ''' stream's Offset made a file offset. Returns no streams when the signature is not BSJB.
    ''' </summary>
    Public Function ReadStreams(ByVal rootOffset As Integer) As StreamEntry()
        Dim ofs As Integer = rootOffset
        Dim root As StorageSignature = Me.ReadStructure(New StorageSignature(), ofs)
        If root.lSignature <> &H424A5342 Then Return New StreamEntry() {}
        ' iVersionString is the byte length of the version text after the signature structure, so
        ' this skip lands on the storage header.
        ofs += root.iVersionString
        Dim header As StorageHeader = Me.ReadStructure(New StorageHeader(), ofs)
        ' With iStreams = 0 this declares an empty array, which makes ParseImage stop after
        ' ReadStreams.
        Dim streams(header.iStreams - 1) As StreamEntry
        For i As Integer = 0 To header.iStreams - 1
            streams(i).HeaderOffset = ofs
            streams(i).RootOffset = rootOffset
            streams(i).Header = Me.ReadStructure(New StorageStream(), ofs)
            ' Stream offsets are stored relative to the metadata root, so adding rootOffset makes
            ' each one a file offset.
            streams(i).Header.Offset += rootOffset
            Dim name As String = StreamName(streams(i))
            If name = "#Strings" Then Me.StringsIndex = i
            ' Each header is 8 bytes of offset and size, then a name padded to a multiple of 4
            ' with at least one NUL. For example, "#~" takes (2 + 4) And Not 3 = 4 bytes, "#GUID"
            ' takes 8 and "#Strings" takes 12. The step is measured from HeaderOffset, so the real
            ' name length decides it rather than where ReadStructure left ofs.
            ofs = streams(i).HeaderOffset + 8 + ((name.Length + 4) And Not 3)
        Next
        Return streams
    End Function

    Private Shared Function StreamName(ByVal stream As StreamEntry) As String
        ' The name is the bytes of rcName up to the first NUL.
        Return System.Text.Encoding.ASCII.GetString(stream.Header.rcName).Split(Chr(0))(0)
    End Function

    ''' <summary>
    ''' Reads the "#~" stream's header and row counts and leaves the offset at the first row.
    ''' </summary>
    Public Function ReadTablesHeader(ByRef offset As Integer) As TableInfo()
        ' If both "#~" and "#-" are present, the later header wins. If neither is, offset stays as
        ' passed in.
        For Each stream As StreamEntry In Me.Streams
            Dim name As String = StreamName(stream)
            If name = "#~" OrElse name = "#-" Then offset = stream.Header.Offset
        Next
        Dim header As TablesHeader = Me.ReadStructure(New TablesHeader(), offset)
        ' This replaces the 0 set earlier by SetHeapSizesAndStringsIndex and picks the row layouts
        ' for every table.
        Me.HeapSizes = header.HeapSizes
        Dim tables As New List(Of TableInfo)
        For n As Integer = 0 To 63
            ' Valid is a 64-bit mask stored as bytes, where table n is bit n Mod 8 of byte n \ 8.
            ' For example, TypeDef (2) is bit 2 of byte 0 and Assembly (0x20) is bit 0 of byte 4.
            ' VB applies >> before And, so the parentheses test a single bit.
            If (header.Valid(n \ 8) >> (n Mod 8) And 1) = 1 Then
                ' Row counts follow one after another in the order of the set bits, so tables come
                ' out in ascending ID order.
                Dim count As RowCount = Me.ReadStructure(New RowCount(), offset)
                tables.Add(New TableInfo With {.ID = n, .Rows = CInt(count.Rows)})
            End If
        Next
        Return tables.ToArray()
    End Function

    ''' <summary>
    ''' Sets both fields to the same value. ParseImage calls it with 0 before the streams are read.
    ''' </summary>
    Public Sub SetHeapSizesAndStringsIndex(ByVal n As Integer)
        Me.HeapSizes = n
        Me.StringsIndex = n
    End Sub

    ''' <summary>
    ''' The table number goes in the top byte and the row in the low 24 bits. For example,
    ''' MakeToken(6, 3) = 0x06000003. A row of 0x1000000 or more would spill into the table byte.
    ''' </summary>
    Public Function MakeToken(ByVal table As Integer, ByVal row As Integer) As Integer
        Return (table << 24) Or row
    End Function

    ''' <summary>
    ''' Copies the method body, header and code, that starts at the file offset.
    ''' </summary>
    Public Function ReadMethodBody(ByVal fileOffset As Integer) As Byte()
        Dim first As Byte = Me.Image(fileOffset)
        Dim size As Integer
        ' The low two bits choose the header form. For a tiny header (2), the upper six bits are
        ' the code size. For example, 0x2E gives 11 code bytes plus 1 header byte, 12 in all.
        Select Case first And 3
            Case 2
                size = 1 + (first >> 2)
            Case 3
                ' For a fat header (3), the top 4 bits of the first 16-bit word give the header
                ' size in dwords, and the code size is at +4. For example, flags 0x3013 with code
                ' size 40 give 3 * 4 + 40 = 52 bytes. The copy stops at the end of the code.
                size = (BitConverter.ToUInt16(Me.Image, fileOffset) >> 12) * 4 + BitConverter.ToInt32(Me.Image, fileOffset + 4)
            Case Else
                Throw New InvalidDataException("No method body header at " & fileOffset)
        End Select
        Dim body(size - 1) As Byte
        ' If size runs past the end of Image, Array.Copy throws, and ParseImage catches it for
        ' that method.
        Array.Copy(Me.Image, fileOffset, body, 0, size)
        Return body
    End Function

    ''' <summary>
    ''' Adds to Literals the "#US" text of each ldstr in the body, keyed by its token.
    ''' </summary>
    Public Sub ReadLiterals(ByVal body As Byte())
        ' us stays -1 when no "#US" stream is found.
        Dim us As Integer = -1
        For Each stream As StreamEntry In Me.Streams
            If StreamName(stream) = "#US" Then us = stream.Header.Offset
        Next
        ' Code starts after the header: 1 byte for a tiny header, or the dword count from the fat
        ' flags times 4.
        Dim i As Integer = If((body(0) And 3) = 2, 1, (BitConverter.ToUInt16(body, 0) >> 12) * 4)
        ' The scan moves byte by byte instead of decoding instruction lengths, so any 0x72 whose
        ' fourth following byte is 0x70 counts as an ldstr. The loop bound keeps body(i + 4)
        ' inside the array.
        Do While i + 4 < body.Length
            If body(i) = &H72 AndAlso body(i + 4) = &H70 Then
                ' The little-endian operand's top byte is the 0x70 just checked, and its low 24
                ' bits are an offset into the #US heap.
                Dim token As Integer = BitConverter.ToInt32(body, i + 1)
                Dim pos As Integer = us + (token And &HFFFFFF)
                ' The entry starts with a compressed length. A clear top bit means one byte, 10 in
                ' the top bits means two bytes, and 110 means four. For example, 0x81 0x02 gives
                ' (0x01 << 8) Or 0x02 = 258.
                Dim length As Integer = Me.Image(pos)
                If (length And &H80) = 0 Then
                    pos += 1
                ElseIf (length And &HC0) = &H80 Then
                    length = ((length And &H3F) << 8) Or Me.Image(pos + 1)
                    pos += 2
                Else
                    length = ((length And &H1F) << 24) Or (CInt(Me.Image(pos + 1)) << 16) Or (CInt(Me.Image(pos + 2)) << 8) Or Me.Image(pos + 3)
                    pos += 4
                End If
                ' The length counts one trailing byte after the UTF-16 text, so length - 1 bytes
                ' are decoded. For example, 11 gives 10 bytes, which is 5 characters. Max keeps a
                ' zero length from becoming -1.
                Me.Literals(token) = System.Text.Encoding.Unicode.GetString(Me.Image, pos, Math.Max(length - 1, 0))
                ' Skips the whole 5-byte instruction, so its operand bytes are not scanned again.
                i += 5
            Else
                i += 1
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Each path returns Nothing. A cancelled dialog runs End, which ends the whole application.
    ''' With Multiselect on, only the first chosen name in FileName is used.
    ''' </summary>
    Public Function OpenFile() As Object
        Dim fName As New OpenFileDialog
        fName.Filter = "*.exe & *.dll|*.exe;*.dll"
        fName.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.System)
        fName.Multiselect = True
        If fName.ShowDialog <> DialogResult.OK Then
            End
        End If
        If fName.FileName.Trim().Length <> 0 Then
            Me.FileName = fName.FileName
            ' Image is replaced before the format check, so a file that is not parsed still
            ' becomes the current Image.
            Me.Image = File.ReadAllBytes(fName.FileName)
            Dim magicOffset = BitConverter.ToInt32(Me.Image, 60) + 24
            ' Only a PE32 (0x10B) or PE32+ (0x20B) magic leads to ParseImage. A file shorter than
            ' the offsets read here makes BitConverter throw.
            Select Case BitConverter.ToInt16(Me.Image, magicOffset)

                Case &H10B, &H20B
                    Me.ParseImage()
                    Return Nothing
            End Select
            Return Nothing
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Writes Image as it is now. Images of 100 bytes or fewer are not offered for saving.
    ''' </summary>
    Public Sub SaveFile()
        If Me.Image.Length > &H64 Then
            Dim dlg As New SaveFileDialog
            dlg.Filter = "*.exe & *.dll|*.exe;*.dll"
            dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.System)
            dlg.FileName = Me.FileName
            If dlg.ShowDialog = DialogResult.OK Then
                If dlg.FileName.Trim().Length <> 0 Then
                    File.WriteAllBytes(dlg.FileName, Me.Image)
                End If
            End If
        End If
    End Sub

End Class
