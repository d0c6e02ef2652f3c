' Declares the byte layouts for walking a managed PE image. The DOS header, PE and optional
' headers, data directories and section headers lead to the CLI header, whose MetaData directory
' points at the metadata root (StorageSignature, StorageHeader, StorageStream) and then at the
' tables header. Each metadata table gets one row layout per mix of two- and four-byte heap or
' coded indexes, because TablesHeader.HeapSizes and the row counts decide those widths. Sequential
' layout, Pack:=1 and fixed-size MarshalAs arrays keep marshalled sizes, such as the 14 bytes of
' TypeDefRow, equal to the span on disk, so consecutive rows sit at multiples of that size.
Imports System.BitConverter
Imports System.Runtime.InteropServices

Partial Public Class AssemblyReader
    ''' <summary>
    ''' Row is typed Object so that one TableRow can carry any of the row layouts below. A structure
    ''' stored there is boxed and must be converted back to its exact type before its fields are
    ''' read.
    ''' </summary>
    Public Structure TableRow
        ''' <summary>
        ''' Only the four arguments are stored. Names keeps all its strings Nothing until it is
        ''' assigned elsewhere.
        ''' </summary>
        Public Sub New(ByVal _ofs As Int32, ByVal _StringsOffset As Int32, ByVal _Row As Object, ByVal _ID As Int32)
            Row = _Row
            StringsOffset = _StringsOffset
            ofs = _ofs
            ID = _ID
        End Sub
        Public ofs As Int32
        Public StringsOffset As Int32
        Public Row As Object
        Public Names As NameSet
        Public ID As Int32
        Structure NameSet
            Dim FullName As String
            Dim EnclosingClassName As String
            Dim NamespaceName As String
            Dim Name As String
        End Structure
    End Structure

    ''' <summary>
    ''' The 60 filler bytes put PE at offset 60 (&amp;H3C), the slot where the DOS header keeps the
    ''' file offset of the PE signature. The marshalled struct is 64 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Structure ImageDosHeader
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
        Dim data() As Byte
        Dim PE As Int32
    End Structure

    ''' <summary>
    ''' This is 24 bytes: the 4-byte signature, Machine, NumberOfSections, and 16 bytes covering the
    ''' rest of the COFF header (time stamp, symbol table pointer and count, optional header size,
    ''' characteristics). In the file the optional header follows directly.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Structure PeFileHeader
        Dim PeSignature As Int32
        Dim Machine As UInt16
        Dim NumberOfSections As Int16
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
        Dim Remainder() As Byte
    End Structure

    ''' <summary>
    ''' The fields total 224 bytes: 40 through FileAlignment, 16 version bytes, three Int32s, 24
    ''' subsystem and stack/heap bytes, NumberOfRvaAndSizes, and 16 directories of 8 bytes. Magic is
    ''' read as an Int32, so it also takes in the two linker version bytes that follow the two-byte
    ''' magic.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Structure ImageOptionalHeader32
        Dim Magic As Int32
        Dim SizeOfCode As Int32
        Dim SizeOfInitializedData As Int32
        Dim SizeOfUninitializedData As Int32
        Dim AddressOfEntryPoint As Int32
        Dim BaseOfCode As Int32
        ''' <summary>
        ''' BaseOfData exists only in this 32-bit form. ImageOptionalHeader64 drops it and widens
        ''' ImageBase to eight bytes, so SectionAlignment lands at offset 32 in both layouts.
        ''' </summary>
        Dim BaseOfData As Int32
        Dim ImageBase As Int32
        Dim SectionAlignment As Int32
        Dim FileAlignment As Int32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
        Dim VersionNumbers() As Byte
        Dim SizeOfImage As Int32
        Dim SizeOfHeaders As Int32
        Dim CheckSum As Int32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
        Dim SubsystemAndSizes() As Byte
        Dim NumberOfRvaAndSizes As Int32
        ''' <summary>
        ''' The array always marshals 16 entries, whatever NumberOfRvaAndSizes says. In the PE
        ''' format, entry 14 points to the CLI header laid out by Cor20Header.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
        Dim DataDirectory() As ImageDataDirectory
    End Structure

    ''' <summary>
    ''' Totals 240 bytes. ImageBase as Int64 aligns the structure to eight, and 240 is already a
    ''' multiple of eight, so no tail padding is added.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure ImageOptionalHeader64
        ''' <summary>
        ''' This is the same four-byte read as in ImageOptionalHeader32, and the low half holds &amp;H20B.
        ''' </summary>
        Public Magic As Int32
        Public SizeOfCode As Int32
        Public SizeOfInitializedData As Int32
        Public SizeOfUninitializedData As Int32
        Public AddressOfEntryPoint As Int32
        Public BaseOfCode As Int32
        Public ImageBase As Int64
        Public SectionAlignment As Int32
        Public FileAlignment As Int32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
        Public VersionNumbers() As Byte
        Public SizeOfImage As Int32
        Public SizeOfHeaders As Int32
        Public CheckSum As Int32
        ''' <summary>
        ''' These are 40 bytes here against 24 in the 32-bit header, because the four stack and heap
        ''' reserve and commit sizes grow from four to eight bytes each.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)>
        Public SubsystemAndSizes() As Byte

        Public NumberOfRvaAndSizes As Int32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
        Public DataDirectory() As ImageDataDirectory
    End Structure

    ''' <summary>
    ''' VirtualAddress is an RVA, not a file offset, so it has to be mapped through the section
    ''' table. A zero pair marks an absent directory.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Size:=8)>
    Public Structure ImageDataDirectory
        Public VirtualAddress As Int32
        Public Size As Int32
    End Structure

    ''' <summary>
    ''' Pack:=1 and Size 40 match the on-disk section header: 8 name bytes, four Int32s, 12 bytes of
    ''' relocation and line-number data, then Characteristics.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Unicode, size:=40)>
    Public Structure ImageSectionHeader
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
        Dim Name() As Byte
        Dim VirtualSize As Int32
        ''' <summary>
        ''' An RVA inside this section maps to a file offset as RVA - SectionRVA + PhysicalOffset.
        ''' With SectionRVA &amp;H2000 and PhysicalOffset &amp;H200, RVA &amp;H2050 sits at file
        ''' offset &amp;H250.
        ''' </summary>
        Dim SectionRVA As Int32
        Dim PhysicalSize As Int32
        Dim PhysicalOffset As Int32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
        Dim RelocationsAndLineNumbers() As Byte
        Dim Characteristics As Int32
    End Structure

    ''' <summary>
    ''' This is 72 bytes: HeaderSize, four runtime version bytes, MetaData, Flags, EntryPointToken,
    ''' and then six directories. MetaData gives the RVA and size of the metadata root, which begins
    ''' with StorageSignature.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure Cor20Header
        Dim HeaderSize As Int32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Dim RuntimeVersion() As Byte
        Dim MetaData As ImageDataDirectory
        Dim Flags As Int32
        Dim EntryPointToken As Int32
        Dim Resources As ImageDataDirectory
        Dim StrongNameSignature As ImageDataDirectory
        Dim CodeManagerTable As ImageDataDirectory
        Dim VTableFixups As ImageDataDirectory
        Dim ExportAddressTableJumps As ImageDataDirectory
        Dim ManagedNativeHeader As ImageDataDirectory
    End Structure

    ''' <summary>
    ''' 16 bytes, followed in the file by a version string of iVersionString bytes, and StorageHeader
    ''' starts right after that string. With iVersionString = 12, StorageHeader sits at root offset 28
    ''' and the first stream header at 32.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure StorageSignature
        Dim lSignature As Int32
        Dim iMajorVer As Int16
        Dim iMinorVer As Int16
        Dim iExtraData As Int32
        Dim iVersionString As Int32
    End Structure

    ''' <summary>
    ''' iStreams counts the stream headers that follow directly after these four bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure StorageHeader
        Dim fFlags As Byte
        Dim pad As Byte
        Dim iStreams As Int16
    End Structure

    ''' <summary>
    ''' In the file, the name is null-terminated and padded to a multiple of four, so a header
    ''' occupies 8 bytes plus that padded length; for #Strings that is 8 + 12 = 20. A marshalled
    ''' StorageStream spans 108 bytes, so the step to the next header comes from the name length,
    ''' not from this size.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure StorageStream
        ''' <summary>
        ''' Offset and Size are relative to the metadata root, that is, the start of
        ''' StorageSignature, not to the file.
        ''' </summary>
        Dim Offset As Int32
        Dim Size As Int32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100)>
        Dim rcName() As Byte
    End Structure

    ''' <summary>
    ''' This is 24 bytes, and in the file it is followed by one four-byte RowCount for each set bit
    ''' in Valid, in table-number order, and then by the rows themselves.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure TablesHeader
        Dim Reserved As Int32
        Dim MajorVersion As Byte
        Dim MinorVersion As Byte
        ''' <summary>
        ''' Bit 0 makes #Strings indexes four bytes, bit 1 does the same for #GUID, and bit 2 for
        ''' #Blob; otherwise each is two bytes. With HeapSizes = 1, names take four bytes and
        ''' signatures two, the mix in FieldRowWideStrings and MethodDefRowWideStrings.
        ''' </summary>
        Dim HeapSizes As Byte
        Dim Reserved2 As Byte

        ''' <summary>
        ''' Read as a 64-bit little-endian mask, bit n set means table n is present. A first byte of
        ''' &amp;H47 marks tables 0, 1, 2 and 6.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
        Dim Valid() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
        Dim Sorted() As Byte
    End Structure

    Public Structure StreamEntry
        Public HeaderOffset As Int32
        Public RootOffset As Int32
        Public Header As StorageStream
    End Structure

    Public Structure TableInfo
        Public ID As Int32
        Public ofs As Int32
        Public Rows As Int32
        Public Name As String
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure RowCount
        Public Rows As UInt32
    End Structure

    ''' <summary>
    ''' This row is kept as raw bytes. The 10 bytes are five two-byte columns (generation, name and
    ''' three GUID indexes), and the two 12-byte variants fit a four-byte name index.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure ModuleRow
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Dim Data() As Byte        'unknown
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure ModuleRowWideStrings
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
        Dim Data() As Byte        'unknown
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure ModuleRowWideStringsBlob
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
        Dim Data() As Byte        'unknown
    End Structure

    ''' <summary>
    ''' This is 6 bytes. Scope is a ResolutionScope coded index whose low two bits pick the target
    ''' table, and Name and TypeNamespace are #Strings offsets.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure TypeRefRow 'namespace for type definitions <=65535
        Dim Scope As Int16
        Dim Name As Int16
        Dim TypeNamespace As Int16
    End Structure

    ''' <summary>
    ''' 2 + 4 + 4 = 10 bytes, and TypeRefRowWideStringsBlob has the same layout.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure TypeRefRowWideStrings 'namespace for type definitions >65535
        Dim Scope As Int16
        Dim Name As Int32
        Dim TypeNamespace As Int32
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure TypeRefRowWideStringsBlob 'namespace for type definitions >65535
        Dim Scope As Int16
        Dim Name As Int32
        Dim TypeNamespace As Int32
    End Structure

    ''' <summary>
    ''' FieldList and MethodList give the first Field and MethodDef rows owned by this type. That
    ''' run ends where the next TypeDef's list begins, or at the end of the table for the last type.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure TypeDefRow ' just pointer to namespace for type definitions <=65535
        Dim Flags As Int32
        Dim Name As UInt16
        Dim TypeNamespace As UInt16
        ''' <summary>
        ''' TypeDefOrRef coded index: the low two bits are the table tag (0 TypeDef, 1 TypeRef, 2
        ''' TypeSpec) and the rest is the row, so &amp;H0005 means TypeRef row 1. Because the field
        ''' is Int16, values from &amp;H8000 up read as negative.
        ''' </summary>
        Dim Extends As Int16             'type reference where this field "were type|Extends"
        Dim FieldList As UInt16
        Dim MethodList As UInt16
    End Structure

    ''' <summary>
    ''' 18 bytes, with the first three fields four bytes wide and the last three two bytes wide;
    ''' TypeDefRowWideStringsBlob repeats it.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure TypeDefRowWideStrings  ' just pointer to namespace for type definitions >65535
        Dim Flags As Int32
        Dim Name As Int32
        Dim TypeNamespace As Int32
        Dim Extends As Int16         'type reference where this field "were type|Extends"
        Dim FieldList As UInt16
        Dim MethodList As UInt16
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure TypeDefRowWideStringsBlob  ' just pointer to namespace for type definitions MAX
        Dim Flags As Int32
        Dim Name As Int32
        Dim TypeNamespace As Int32
        Dim Extends As Int16         'type reference where this field "were type|Extends"
        Dim FieldList As UInt16
        Dim MethodList As UInt16
    End Structure

    ''' <summary>
    ''' The four Flags/Name/Signature variants cover each mix of 2- and 4-byte Name and Signature,
    ''' at 6, 8, 10 and 8 bytes. Pack:=1 keeps them that size: with default packing FieldRowWideStrings would
    ''' gain two bytes after Flags and two at the end, 12 instead of 8.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure FieldRow
        Dim Flags As Int16
        Dim Name As UInt16
        Dim Signature As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure FieldRowWideStrings
        Dim Flags As Int16
        Dim Name As Int32
        Dim Signature As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure FieldRowWideStringsBlob
        Dim Flags As Int16
        Dim Name As Int32
        Dim Signature As Int32
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure FieldRowWideBlob
        Dim Flags As Int16
        Dim Name As UInt16
        Dim Signature As Int32
    End Structure
    ''' <summary>
    ''' This is 14 bytes. The three wider variants below come to 16, 18 and 16 bytes as Name,
    ''' Signature or both grow to four bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure MethodDefRow
        ''' <summary>
        ''' Points to the method body, and is zero for methods with no IL body, such as abstract or
        ''' external ones.
        ''' </summary>
        Dim RVA As UInt32
        Dim ImplFlags As Int16
        Dim Flags As Int16
        Dim Name As UInt16
        Dim Signature As Int16
        Dim ParamList As UInt16
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure MethodDefRowWideStrings
        Dim RVA As UInt32
        Dim ImplFlags As Int16
        Dim Flags As Int16
        Dim Name As Int32
        Dim Signature As Int16
        Dim ParamList As UInt16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure MethodDefRowWideStringsBlob
        Dim RVA As UInt32
        Dim ImplFlags As Int16
        Dim Flags As Int16
        Dim Name As Int32
        Dim Signature As Int32
        Dim ParamList As UInt16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure MethodDefRowWideBlob
        Dim RVA As UInt32
        Dim ImplFlags As Int16
        Dim Flags As Int16
        Dim Name As UInt16
        Dim Signature As Int32
        Dim ParamList As UInt16
    End Structure
    ''' <summary>
    ''' 6 bytes. ParamRowWideStrings and ParamRowWideStringsBlob share one 8-byte layout with a 4-byte Name.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure ParamRow
        Dim Flags As Int16
        ''' <summary>
        ''' Sequence 0 refers to the return value, and 1 upward to the parameters in order.
        ''' </summary>
        Dim Sequence As Int16
        Dim Name As UInt16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure ParamRowWideStrings
        Dim Flags As Int16
        Dim Sequence As Int16
        Dim Name As Int32
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure ParamRowWideStringsBlob
        Dim Flags As Int16
        Dim Sequence As Int16
        Dim Name As Int32
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure InterfaceImplRow
        Dim ClassIndex As Int16
        Dim InterfaceIndex As Int16
    End Structure
    ''' <summary>
    ''' This is 6 bytes. ClassIndex is a MemberRefParent coded index whose low three bits pick the
    ''' parent table.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure MemberRefRow
        Dim ClassIndex As Int16
        Dim Name As Int16
        Dim Signature As Int16
    End Structure
    ''' <summary>
    ''' 2 + 4 + 2 = 8 bytes, while MemberRefRowWideStringsBlob takes 12 and MemberRefRowWideBlob takes 10.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure MemberRefRowWideStrings
        Dim ClassIndex As Int16
        Dim Name As Int32
        Dim Signature As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure MemberRefRowWideStringsBlob
        Dim ClassIndex As Int32
        Dim Name As Int32
        Dim Signature As Int32
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure MemberRefRowWideBlob
        Dim ClassIndex As Int32
        Dim Name As Int16
        Dim Signature As Int32
    End Structure
    ''' <summary>
    ''' 1 + 1 + 2 + 2 = 6 bytes, and ConstantRowWideBlob takes 8.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure ConstantRow
        ''' <summary>
        ''' ElementType is the one-byte element type code of the value, and Padding is the zero byte
        ''' the format places after it.
        ''' </summary>
        Dim ElementType As Byte
        Dim Padding As Byte
        Dim Parent As Int16
        Dim Value As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure ConstantRowWideBlob
        Dim ElementType As Byte
        Dim Padding As Byte
        Dim Parent As Int16
        Dim Value As Int32
    End Structure
    ''' <summary>
    ''' This is 6 bytes. Parent is a coded index with a five-bit tag, so as two bytes it reaches
    ''' only rows up to 2047, and ConstructorIndex carries a three-bit tag.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure CustomAttributeRow
        Dim Parent As UInt16
        Dim ConstructorIndex As UInt16
        Dim Value As UInt16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure CustomAttributeRowWideStrings
        Dim Parent As Int32
        Dim ConstructorIndex As UInt16
        Dim Value As UInt16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure CustomAttributeRowWideBlob
        Dim Parent As Int32
        Dim ConstructorIndex As Int32
        Dim Value As Int32
    End Structure
    ''' <summary>
    ''' This is 4 bytes, and 6 in the wide-blob form, where NativeType is a four-byte #Blob offset.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure FieldMarshalRow
        Dim Parent As Int16
        Dim NativeType As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure FieldMarshalRowWideBlob
        Dim Parent As Int16
        Dim NativeType As Int32
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure DeclSecurityRow
        Dim Action As Int16
        Dim Parent As Int16
        Dim PermissionSet As Int32

    End Structure
    ''' <summary>
    ''' Pack:=1 keeps ClassSize at offset 2 and the row at 8 bytes. With default packing, ClassSize
    ''' would move to offset 4 and the row would grow to 12.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure ClassLayoutRow
        Dim PackingSize As Int16
        Dim ClassSize As Int32
        Dim Parent As Int16
    End Structure
    ''' <summary>
    ''' StandAloneSigRow/StandAloneSigRowWideBlob and TypeSpecRow/TypeSpecRowWideBlob pair a 2-byte and a 4-byte Signature in the same
    ''' way.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure StandAloneSigRow
        Dim Signature As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure StandAloneSigRowWideBlob
        Dim Signature As Int32
    End Structure
    ''' <summary>
    ''' EventMapRow and PropertyMapRow pair a TypeDef row with the first Event or Property row of
    ''' its run. Each run ends where the next map row's list starts.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure EventMapRow
        Dim Parent As Int16
        Dim EventList As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure EventRow
        Dim Flags As Int16
        Dim Name As Int16
        Dim EventType As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure EventRowWideStrings
        Dim Flags As Int16
        Dim Name As Int32
        Dim EventType As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure PropertyMapRow
        Dim Parent As Int16
        Dim PropertyList As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure PropertyRow
        Dim Flag As Int16
        Dim Name As UInt16
        Dim Signature As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure PropertyRowWideStrings
        Dim Flag As Int16
        Dim Name As Int32
        Dim Signature As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure PropertyRowWideBlob
        Dim Flag As Int16
        Dim Name As UInt16
        Dim Signature As Int32
    End Structure
    ''' <summary>
    ''' Semantics holds flag bits such as setter, getter and adder. Method is a MethodDef row, and
    ''' Association is a HasSemantics coded index whose one-bit tag chooses between Event and
    ''' Property.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure MethodSemanticsRow
        Dim Semantics As Int16
        Dim Method As Int16
        Dim Association As Int16
    End Structure
    ''' <summary>
    ''' ClassIndex is a TypeDef row. MethodBody and MethodDeclaration are MethodDefOrRef coded
    ''' indexes with a one-bit tag.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure MethodImplRow
        Dim ClassIndex As Int16
        Dim MethodBody As Int16
        Dim MethodDeclaration As Int16
    End Structure
    ''' <summary>
    ''' ModuleRefRow and ModuleRefRowWideStrings hold a 2-byte and a 4-byte Name.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure ModuleRefRow
        Dim Name As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure ModuleRefRowWideStrings
        Dim Name As Int32
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure TypeSpecRow
        Dim Signature As Int16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure TypeSpecRowWideBlob
        Dim Signature As Int32
    End Structure

    ''' <summary>
    ''' This is 8 bytes, and ImplMapRowWideStrings widens only ImportName, giving 10.
    ''' MemberForwarded is a coded index with a one-bit tag, and ImportScope is a ModuleRef row.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure ImplMapRow
        Dim MappingFlags As UInt16
        Dim MemberForwarded As UInt16
        Dim ImportName As UInt16
        Dim ImportScope As UInt16
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure ImplMapRowWideStrings
        Dim MappingFlags As UInt16
        Dim MemberForwarded As UInt16
        Dim ImportName As Int32
        Dim ImportScope As Int16
    End Structure

    ''' <summary>
    ''' FieldListCount and PublicFieldListCount are Int16, so counts above 32767 do not fit, while MethodListCount is UInt32.
    ''' </summary>
    Public Structure TypeDefInfo
        Public Name As String ' Name
        Public TypeNamespace As Int32 ' Namespace
        Public EnclosingClass As Int32 ' Enclosing Class
        Public IsNestedClass As Int16 ' IsNestedClass
        Public Super As Int32 ' Super
        Public MethodList As Int32 ' Method List
        Public MethodListCount As UInt32 ' Method List Count
        Public FieldList As Int32 ' Field List
        Public FieldListCount As Int16 ' Field List Count
        Public PublicFieldListCount As Int16 ' Public Field List Count
        Public HHHHH506() As Byte
        Public HHHHH507() As Byte
        Public MID As Int32
        Public ID As Int32
        Public EP As Boolean
        Public FlagsChange As Boolean
    End Structure

    ''' <summary>
    ''' This is 6 bytes. Each row gives the RVA of a field's initial data, for fields with bit 8
    ''' set, the bit that FieldFlags reads into HasFieldRVA.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure FieldRVARow
        Public RVA As UInt32
        Public Field As UInt16
    End Structure

    ''' <summary>
    ''' This is 22 bytes: hash algorithm (4), four two-byte version parts (8), flags (4), and
    ''' two-byte public key, name and culture indexes. The wide-blob form is 24 bytes, with a
    ''' four-byte public key index.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure AssemblyRow
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=22)>
        Dim Data() As Byte
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure AssemblyRowWideBlob
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
        Dim Data() As Byte
    End Structure
    ''' <summary>
    ''' This is 20 bytes: version (8), flags (4), and four two-byte indexes for public key or token,
    ''' name, culture and hash value. It becomes 24 when both blob indexes grow to four bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure AssemblyRefRow
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Dim Data() As Byte        'unknown
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure AssemblyRefRowWideBlob
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
        Dim Data() As Byte        'unknown
    End Structure
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure ManifestResourceRow
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
        Dim Data() As Byte        'unknown
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure NestedClassRow
        Dim NestedClass As UInt16
        Dim EnclosingClass As UInt16
    End Structure

    ''' <summary>
    ''' This is 8 bytes. Owner is a TypeOrMethodDef coded index with a one-bit tag, and Number is
    ''' the parameter's position, counted from 0.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure GenericParamRow
        Dim Number As UInt16
        Dim Flags As UInt16
        Dim Owner As UInt16
        Dim Name As UInt16
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure HHHHH232
        Dim Number As UInt16
        Dim Flags As UInt16
        Dim Owner As UInt16
        Dim Name As UInt16
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure MethodSpecRow
        Dim Method As UInt16
        Dim Instantiation As UInt16
    End Structure

End Class
