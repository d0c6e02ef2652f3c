Imports System.BitConverter
Imports System.Runtime.InteropServices

Partial Public Class HHHHH156
    Public Structure HHHHH245
        ''' <summary>
        ''' Only the four arguments are stored. INI keeps all its strings Nothing until it is
        ''' assigned elsewhere.
        ''' </summary>
        Public Sub New(ByVal _ofs As Int32, ByVal _BASE As Int32, ByVal _IStructure As Object, ByVal _ID As Int32)
            ' Assigning a structure to the Object field boxes a copy, so later changes to the
            ' caller's value are not seen here.
            IStructure = _IStructure
            BASE = _BASE
            ofs = _ofs
            ID = _ID
        End Sub
        Public ofs As Int32
        Public BASE As Int32
        Public IStructure As Object
        Public INI As HHHHH249
        Public ID As Int32
        Structure HHHHH249
            Dim FULLNAME As String
            Dim EnclosingClassName As String
            Dim NamespaceName As String
            Dim Name As String
        End Structure
    End Structure

    ''' <summary>
    ''' The 60 bytes place PE at file offset &amp;H3C, the DOS header field that holds the file
    ''' offset of the PE signature. The struct is 64 bytes in all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Structure HHHHH159
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
        Dim data() As Byte
        Dim PE As Int32
    End Structure

    ''' <summary>
    ''' 4 + 2 + 2 + 16 = 24 bytes, covering the PE signature plus the 20-byte COFF file header, with
    ''' NumberOfSections at offset 6.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Structure HHHHH160
        Dim HHHHH349 As Int32
        Dim HHHHH350 As UInt16
        Dim NumberOfSections As Int16
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
        Dim HHHHH351() As Byte
    End Structure

    ''' <summary>
    ''' This is the PE32 optional header, 224 bytes: ImageBase at 28, SizeOfImage at 56 and the 16
    ''' data directories at 96.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Structure HHHHH161
        ''' <summary>
        ''' Magic is read as four bytes, so the two linker version bytes fill the upper half. Only
        ''' Magic And &amp;HFFFF is the header magic, &amp;H10B for PE32.
        ''' </summary>
        Dim Magic As Int32
        Dim SizeOfCode As Int32
        Dim HHHHH352 As Int32
        Dim HHHHH353 As Int32
        Dim AddressOfEntryPoint As Int32
        Dim BaseOfCode As Int32
        Dim BaseOfData As Int32
        Dim ImageBase As Int32
        Dim SectionAlignment As Int32
        Dim FileAlignment As Int32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
        Dim HHHHH354() As Byte
        Dim SizeOfImage As Int32
        Dim SizeOfHeaders As Int32
        Dim HHHHH355 As Int32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
        Dim HHHHH356() As Byte
        Dim HHHHH357 As Int32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
        Dim HHHHH358() As HHHHH163
    End Structure

    ''' <summary>
    ''' This is the PE32+ layout, 240 bytes, with no BaseOfData and an 8-byte ImageBase at offset
    ''' 24. Default packing adds no padding only because 24 is already 8-aligned, so moving a field
    ''' before it can shift every later offset.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure HHHHH162
        ''' <summary>
        ''' This is the same four-byte read as in HHHHH161, and the low half holds &amp;H20B.
        ''' </summary>
        Public Magic As Int32
        Public SizeOfCode As Int32
        Public HHHHH359 As Int32
        Public HHHHH360 As Int32
        Public AddressOfEntryPoint As Int32
        Public BaseOfCode As Int32
        Public ImageBase As Int64
        Public SectionAlignment As Int32
        Public FileAlignment As Int32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
        Public HHHHH361() As Byte
        Public SizeOfImage As Int32
        Public SizeOfHeaders As Int32
        Public HHHHH362 As Int32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)>
        Public HHHHH363() As Byte

        Public HHHHH364 As Int32
        ''' <summary>
        ''' Entry 14 of the 16 directories is the CLI runtime header.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
        Public HHHHH365() As HHHHH163
    End Structure

    <StructLayout(LayoutKind.Sequential, Size:=8)>
    Public Structure HHHHH163
        Public VirtualAddress As Int32
        Public Size As Int32
    End Structure

    ''' <summary>
    ''' Each section header is exactly 40 bytes, and Name is not null-terminated when all eight
    ''' bytes are used. An RVA inside the section maps to a file position as rva - SectionRVA +
    ''' PhysicalOffset: with SectionRVA &amp;H2000 and PhysicalOffset &amp;H200, RVA &amp;H2050 is
    ''' at &amp;H250.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Unicode, size:=40)>
    Public Structure HHHHH164
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
        Dim Name() As Byte
        Dim VirtualSize As Int32
        Dim SectionRVA As Int32
        Dim PhysicalSize As Int32
        Dim PhysicalOffset As Int32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
        Dim HHHHH366() As Byte
        Dim HHHHH367 As Int32
    End Structure

    ''' <summary>
    ''' 72 bytes, with MetaData at offset 8, Flags at 16, EntryPointToken at 20 and six more
    ''' directories after that. MetaData.VirtualAddress is an RVA and must be mapped through the
    ''' section table before the file is read.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure HHHHH165
        Dim HHHHH368 As Int32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Dim HHHHH369() As Byte
        Dim MetaData As HHHHH163
        Dim Flags As Int32
        Dim EntryPointToken As Int32
        Dim Resources As HHHHH163
        Dim HHHHH370 As HHHHH163
        Dim HHHHH371 As HHHHH163
        Dim HHHHH372 As HHHHH163
        Dim HHHHH373 As HHHHH163
        Dim HHHHH374 As HHHHH163
    End Structure

    ''' <summary>
    ''' 16 bytes, followed in the file by a version string of iVersionString bytes, and HHHHH167
    ''' starts right after that string. With iVersionString = 12, HHHHH167 sits at root offset 28
    ''' and the first stream header at 32.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure HHHHH166
        Dim HHHHH375 As Int32
        Dim HHHHH376 As Int16
        Dim HHHHH377 As Int16
        Dim iExtraData As Int32
        Dim iVersionString As Int32
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Private Structure HHHHH167
        Dim HHHHH378 As Byte
        Dim HHHHH379 As Byte
        Dim iStreams As Int16
    End Structure

    ''' <summary>
    ''' On disk the name is null-terminated and padded to a four-byte boundary, so a header takes 8
    ''' bytes plus that rounded length, not 108. "#~" takes 12 bytes and "#Strings" 20. Offset is
    ''' relative to the metadata root.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure HHHHH168
        Dim Offset As Int32
        Dim Size As Int32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)>
        Dim rcName() As Byte
    End Structure

    ''' <summary>
    ''' 24 bytes, followed by one four-byte row count for each set bit in Valid, lowest table first.
    ''' The byte at offset 6 holds the heap-size bits: bit 0 widens #Strings indexes to four bytes,
    ''' bit 1 does the same for #GUID and bit 2 for #Blob. These bits decide which of the 2-byte and
    ''' 4-byte variants below fits a row.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure HHHHH169
        Dim HHHHH380 As Int32
        Dim HHHHH381 As Byte
        Dim HHHHH382 As Byte
        Dim HHHHH383 As Byte
        Dim HHHHH384 As Byte

        ''' <summary>
        ''' Bit n, taken from byte n \ 8, marks table n as present. With bits 0, 1 and 2 set, three
        ''' counts follow and the rows begin at offset 24 + 12 = 36.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
        Dim Valid() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
        Dim Sorted() As Byte
    End Structure

    Public Structure HHHHH170
        Public ofs As Int32
        Public BASE As Int32
        Public SS As HHHHH168
    End Structure

    Public Structure HHHHH171
        Public ID As Int32
        Public ofs As Int32
        Public Rows As Int32
        Public Name As String
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH172
        Public Rows As UInt32
    End Structure

    ''' <summary>
    ''' These are raw rows of fixed length. Each length must equal the on-disk row size for the
    ''' index widths in use, or every later row of that table is misread.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH173
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Dim HHHHH385() As Byte        'unknown
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH174
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
        Dim HHHHH386() As Byte        'unknown
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH175       'assembly table
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
        Dim HHHHH387() As Byte        'unknown
    End Structure

    ''' <summary>
    ''' 6 bytes with 2-byte indexes. Int16 reads an index above 32767 as negative, and And
    ''' &amp;HFFFF recovers it.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH176 'namespace for type definitions <=65535
        Dim Scope As Int16
        Dim Name As Int16
        Dim HHHHH388 As Int16
    End Structure

    ''' <summary>
    ''' 2 + 4 + 4 = 10 bytes, and HHHHH178 has the same layout.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH177 'namespace for type definitions >65535
        Dim Scope As Int16
        Dim Name As Int32
        Dim HHHHH389 As Int32
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH178 'namespace for type definitions >65535
        Dim Scope As Int16
        Dim Name As Int32
        Dim HHHHH390 As Int32
    End Structure

    ''' <summary>
    ''' 4 + 2 * 5 = 14 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH179 ' just pointer to namespace for type definitions <=65535
        Dim Flags As Int32
        Dim Name As UInt16
        Dim T1 As UInt16
        Dim T2 As Int16             'type reference where this field "were type|Extends"
        Dim T3 As UInt16
        Dim T4 As UInt16
    End Structure

    ''' <summary>
    ''' 18 bytes, with the first three fields four bytes wide and the last three two bytes wide;
    ''' HHHHH181 repeats it.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH180  ' just pointer to namespace for type definitions >65535
        Dim Flags As Int32
        Dim Name As Int32
        Dim T1 As Int32
        Dim T2 As Int16         'type reference where this field "were type|Extends"
        Dim T3 As UInt16
        Dim T4 As UInt16
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH181  ' just pointer to namespace for type definitions MAX
        Dim Flags As Int32
        Dim Name As Int32
        Dim T1 As Int32
        Dim T2 As Int16         'type reference where this field "were type|Extends"
        Dim T3 As UInt16
        Dim T4 As UInt16
    End Structure

    ''' <summary>
    ''' The four Flags/Name/Signature variants cover each mix of 2- and 4-byte Name and Signature,
    ''' at 6, 8, 10 and 8 bytes. Pack:=1 keeps them that size: with default packing HHHHH183 would
    ''' gain two bytes after Flags and two at the end, 12 instead of 8.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH182
        Dim Flags As Int16
        Dim Name As UInt16
        Dim Signature As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH183
        Dim Flags As Int16
        Dim Name As Int32
        Dim Signature As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH184
        Dim Flags As Int16
        Dim Name As Int32
        Dim Signature As Int32
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH185
        Dim Flags As Int16
        Dim Name As UInt16
        Dim Signature As Int32
    End Structure
    ''' <summary>
    ''' These cover the same four Name and Signature mixes, at 14, 16, 18 and 16 bytes, and the last
    ''' field stays two bytes in every variant.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH186
        Dim RVA As UInt32
        Dim ImplFlags As Int16
        Dim Flags As Int16
        Dim Name As UInt16
        Dim Signature As Int16
        Dim ParamList As UInt16
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH187
        Dim RVA As UInt32
        Dim ImplFlags As Int16
        Dim Flags As Int16
        Dim Name As Int32
        Dim Signature As Int16
        Dim ParamList As UInt16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH188
        Dim RVA As UInt32
        Dim ImplFlags As Int16
        Dim Flags As Int16
        Dim Name As Int32
        Dim Signature As Int32
        Dim ParamList As UInt16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH189
        Dim RVA As UInt32
        Dim ImplFlags As Int16
        Dim Flags As Int16
        Dim Name As UInt16
        Dim Signature As Int32
        Dim ParamList As UInt16
    End Structure
    ''' <summary>
    ''' 6 bytes. HHHHH191 and HHHHH192 share one 8-byte layout with a 4-byte Name.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH190
        Dim Flags As Int16
        Dim HHHHH393 As Int16
        Dim Name As UInt16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH191
        Dim Flags As Int16
        Dim HHHHH394 As Int16
        Dim Name As Int32
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH192
        Dim Flags As Int16
        Dim HHHHH395 As Int16
        Dim Name As Int32
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH193 'class layout table
        Dim HHHHH396 As Int16
        Dim HHHHH397 As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH194
        Dim HHHHH398 As Int16
        Dim HHHHH399 As Int16
        Dim HHHHH400 As Int16
    End Structure
    ''' <summary>
    ''' 2 + 4 + 2 = 8 bytes, while HHHHH196 takes 12 and HHHHH197 takes 10.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH195
        Dim HHHHH401 As Int16 'class_offset - this table only on class with explicit data layout
        Dim HHHHH402 As Int32 'size of class
        Dim HHHHH403 As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH196
        Dim HHHHH404 As Int32 'class_offset - this table only on class with explicit data layout
        Dim HHHHH405 As Int32 'size of class
        Dim HHHHH406 As Int32
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH197
        Dim HHHHH407 As Int32 'class_offset - this table only on class with explicit data layout
        Dim HHHHH408 As Int16 'size of class
        Dim HHHHH409 As Int32
    End Structure
    ''' <summary>
    ''' 1 + 1 + 2 + 2 = 6 bytes, and HHHHH199 takes 8.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH198
        Dim HHHHH410 As Byte 'class_offset - this table only on class with explicit data layout
        Dim HHHHH411 As Byte 'size of class
        Dim HHHHH412 As Int16
        Dim HHHHH413 As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH199
        Dim HHHHH414 As Byte 'class_offset - this table only on class with explicit data layout
        Dim HHHHH415 As Byte 'size of class
        Dim HHHHH416 As Int16
        Dim HHHHH417 As Int32
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH200
        Dim HHHHH418 As UInt16
        Dim HHHHH419 As UInt16
        Dim HHHHH420 As UInt16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH201
        Dim HHHHH421 As Int32
        Dim HHHHH422 As UInt16
        Dim HHHHH423 As UInt16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH202
        Dim HHHHH424 As Int32
        Dim HHHHH425 As Int32
        Dim HHHHH426 As Int32
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH203
        Dim HHHHH427 As Int16
        Dim HHHHH428 As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH204
        Dim HHHHH429 As Int16
        Dim HHHHH430 As Int32
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH205
        Dim HHHHH431 As Int16
        Dim HHHHH432 As Int16
        Dim HHHHH433 As Int32

    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH206
        Dim HHHHH434 As Int16
        Dim HHHHH435 As Int32
        Dim HHHHH436 As Int16
    End Structure
    ''' <summary>
    ''' HHHHH207/HHHHH208 and HHHHH220/HHHHH221 pair a 2-byte and a 4-byte Signature in the same
    ''' way.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH207
        Dim Signature As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH208
        Dim Signature As Int32
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH209
        Dim HHHHH437 As Int16
        Dim HHHHH438 As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH210
        Dim Flags As Int16
        Dim Name As Int16
        Dim HHHHH439 As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH211
        Dim Flags As Int16
        Dim HHHHH440 As Int32
        Dim HHHHH441 As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH212
        Dim HHHHH442 As Int16
        Dim HHHHH443 As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH213
        Dim Flag As Int16
        Dim Name As UInt16
        Dim HHHHH444 As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH214
        Dim Flag As Int16
        Dim Name As Int32
        Dim HHHHH445 As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH215
        Dim Flag As Int16
        Dim Name As UInt16
        Dim HHHHH446 As Int32
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH216
        Dim HHHHH447 As Int16
        Dim HHHHH448 As Int16
        Dim HHHHH449 As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH217
        Dim HHHHH450 As Int16
        Dim HHHHH451 As Int16
        Dim HHHHH452 As Int16
    End Structure
    ''' <summary>
    ''' HHHHH218 and HHHHH219 hold a 2-byte and a 4-byte Name.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH218
        Dim Name As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH219
        Dim Name As Int32
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH220
        Dim Signature As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH221
        Dim Signature As Int32
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH222
        Dim HHHHH453 As UInt16
        Dim HHHHH454 As UInt16
        Dim HHHHH455 As UInt16
        Dim HHHHH456 As UInt16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH223
        Dim HHHHH457 As UInt16
        Dim HHHHH458 As UInt16
        Dim HHHHH459 As Int32
        Dim HHHHH460 As Int16
    End Structure

    ''' <summary>
    ''' HHHHH504 and HHHHH505 are Int16, so counts above 32767 do not fit, while HHHHH502 is UInt32.
    ''' </summary>
    Public Structure HHHHH241
        Public HHHHH496 As String ' Name
        Public HHHHH497 As Int32 ' Namespace
        Public HHHHH498 As Int32 ' Enclosing Class
        Public HHHHH499 As Int16 ' IsNestedClass
        Public HHHHH500 As Int32 ' Super
        Public HHHHH501 As Int32 ' Method List
        Public HHHHH502 As UInt32 ' Method List Count
        Public HHHHH503 As Int32 ' Field List
        Public HHHHH504 As Int16 ' Field List Count
        Public HHHHH505 As Int16 ' Public Field List Count
        Public HHHHH506() As Byte
        Public HHHHH507() As Byte
        Public MID As Int32
        Public ID As Int32
        Public EP As Boolean
        Public FlagsChange As Boolean
    End Structure

    ''' <summary>
    ''' 4 + 2 = 6 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH224
        Public RVA As UInt32
        Public Filed As UInt16
    End Structure

    ''' <summary>
    ''' Raw rows of 22, 24, 20, 24 and 12 bytes. Each must equal the on-disk size or later rows
    ''' shift.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH225
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=22)>
        Dim HHHHH461() As Byte
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH226
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
        Dim HHHHH462() As Byte
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH227
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Dim HHHHH463() As Byte        'unknown
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH228
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
        Dim HHHHH464() As Byte        'unknown
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH229
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
        Dim HHHHH465() As Byte        'unknown
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH230
        Dim NestedClass As UInt16
        Dim EnclosingClass As UInt16
    End Structure

    ''' <summary>
    ''' HHHHH232 repeats this 8-byte layout field for field.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH231
        Dim Number As UInt16
        Dim Flags As UInt16
        Dim Ovner As UInt16
        Dim Name As UInt16
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH232
        Dim Number As UInt16
        Dim Flags As UInt16
        Dim Ovner As UInt16
        Dim Name As UInt16
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH233
        Dim HHHHH466 As UInt16 'reference scope
        Dim HHHHH467 As UInt16 'resolutionscope
    End Structure

End Class
