' Declares more value types of Int16 and Int32 fields with explicit sequential layout, nesting
' ImageSectionHeader in HHHHH239 and an ArrayList in HHHHH237. Where an explicit Size is given,
' the fields add up to exactly that size, so marshalled instances carry no extra padding.
Imports System.Runtime.InteropServices

Partial Public Class AssemblyReader
    ''' <summary>
    ''' The fields total 4 + 4 + 2 × 4 = 16, equal to the declared Size.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode, Pack:=1, size:=16)>
    Structure HHHHH234
        Dim TokenClass As Int32                  'Token Class
        Dim ImplementationToken As Int32                  'Implementation Token
        Dim DeclarationToken As Int16                  'Declaration Token
        Dim MethodDefToken As Int16                  'MethodDef Token
        Dim HHHHH472 As Int16
        Dim HHHHH473 As Int16
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode, Pack:=1, size:=16)>
    Structure HHHHH235
        Dim VisibilityMask As Int32               'Visibility Mask
        Dim Visibility As Int32               'Visibility
        Dim ParentToken As Int32               'Parent Token
        Dim HHHHH477 As Int32
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode, Pack:=1, size:=8)>
    Structure HHHHH236
        Dim HHHHH478 As Int32
        Dim HHHHH479 As Int32
    End Structure

    ''' <summary>
    ''' Unlike its neighbours, this type holds an object reference, so it is not a plain byte
    ''' layout. Its nested HHHHH247 totals 12 bytes under Pack:=1, and HHHHH248 totals 24.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Structure HHHHH237
        Dim HHHHH480 As ArrayList
        Dim HHHHH481 As Int32

        <StructLayout(LayoutKind.Sequential, Pack:=1)>
        Structure HHHHH247
            Dim Flags As Int16
            Dim HHHHH562 As Int16
            Dim ClassFile As Byte       'classfile
            Dim TableToken As Int16    'table token
            Dim HHHHH565 As Byte
            Dim ClassToken As Int32
        End Structure

        <StructLayout(LayoutKind.Sequential, Pack:=1)>
        Structure HHHHH248
            Dim Flags As Int32
            Dim HHHHH566 As Int32
            Dim HHHHH567 As Int32
            Dim HHHHH568 As Int32
            Dim HHHHH569 As Int32
            Dim ClassToken As Int32
        End Structure
    End Structure

    ''' <summary>
    ''' Pack:=8 leaves the two Int16 fields at offsets 8 and 10, and the total 4 + 4 + 2 + 2 + 7 × 4
    ''' is exactly the declared 40.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=8, CharSet:=CharSet.Unicode, size:=40)>
    Structure HHHHH238
        Dim HHHHH482 As Int32
        Dim HHHHH483 As Int32
        Dim HHHHH484 As Int16
        Dim HHHHH485 As Int16
        Dim HHHHH486 As Int32
        Dim HHHHH487 As Int32
        Dim HHHHH488 As Int32
        Dim HHHHH489 As Int32
        Dim HHHHH490 As Int32
        Dim HHHHH491 As Int32
        Dim HHHHH492 As Int32
    End Structure

    ''' <summary>
    ''' With no StructLayout attribute, Visual Basic structures still default to sequential layout,
    ''' so SI follows the Int32.
    ''' </summary>
    Structure HHHHH239
        Dim HHHHH493 As Int32
        Dim SI As ImageSectionHeader
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Structure HHHHH240
        Dim HHHHH494 As Int32
        Dim HHHHH495 As Int32
    End Structure
End Class
