Imports System.BitConverter
Imports System.Collections

Partial Public Class HHHHH156
    Public Structure HHHHH243
        Public HHHHH520 As Boolean 'PrivateScope
        Public HHHHH521 As Boolean 'Private
        Public HHHHH522 As Boolean 'FamANDAssem
        Public HHHHH523 As Boolean 'Assembly
        Public HHHHH524 As Boolean 'Family
        Public HHHHH525 As Boolean 'FamORAssem
        Public HHHHH526 As Boolean 'Public
        Public HHHHH527 As Boolean 'MaskAccess
        Public HHHHH528 As Boolean 'Concerete
        Public HHHHH529 As Boolean 'Sealed
        Public HHHHH530 As Boolean 'Abstract
        Public HHHHH531 As Boolean 'Class
        Public HHHHH532 As Boolean 'Valuedtype
        Public HHHHH533 As Boolean 'SpeciallName
        Public HHHHH534 As Boolean 'BeforeFieldInit
        Public HHHHH535 As Boolean 'Enum
        Public HHHHH536 As Boolean 'Struct
        Public HHHHH537 As Boolean 'Delegate
        Public HHHHH538 As Boolean 'unknown
        Public HHHHH539 As Boolean 'InitLocal
        Public HHHHH540 As Boolean 'valid managed module

        Public Sub New(ByVal Flags As UInt32)
            Try
                Dim result As UInt16 = 0
                Try
                    ' A UInt16 shift count is masked to its low four bits, so 26 + 3 = 29 shifts
                    ' by 13 and keeps the low three bits. For Flags = &H0081 the result is 1.
                    result = CType((CType((CType(Flags And &HFFFF, UInt16) << (26 + 3)), UInt16) >> (26 + 3)), UInt16)
                    UInt16.Parse(CType(CType((Flags >> 3), UInt32) << 3, UInt32))
                Catch ex As Exception
                End Try
                ' Value 7 has a case here, so every result from 0 to 7 sets exactly one of these
                ' eight flags.
                Select Case result
                    Case &H0 : HHHHH520 = True
                    Case &H1 : HHHHH521 = True
                    Case &H2 : HHHHH522 = True
                    Case &H3 : HHHHH523 = True
                    Case &H4 : HHHHH524 = True
                    Case &H5 : HHHHH525 = True
                    Case &H6 : HHHHH526 = True
                    Case &H7 : HHHHH527 = True
                End Select
                ' Four bytes from GetBytes give ba indexes 0 to 31, so ba(18) and ba(20) stay in
                ' range.
                Dim ba As New BitArray(GetBytes(Flags))
                ' A Boolean compared with 0 is True only when clear, so this holds only when bits
                ' 3 and 4 are both clear.
                If ba(3) = 0 And ba(4) = 0 Then HHHHH528 = True
                HHHHH529 = CType(ba(3), Boolean) 'sealed
                HHHHH530 = CType(ba(4), Boolean) 'abstract
                ' Once this point is reached, exactly one of HHHHH531 and HHHHH532 is set, chosen
                ' by bit 5.
                If CType(ba(5), Boolean) = True Then
                    HHHHH532 = True
                Else
                    HHHHH531 = True
                End If
                HHHHH533 = CType(ba(7), Boolean)
                HHHHH534 = CType(ba(8), Boolean) 'static ctor
                HHHHH535 = CType(ba(10), Boolean) 'enum
                HHHHH536 = CType(ba(12), Boolean) 'struct
                HHHHH537 = CType(ba(13), Boolean) 'delegate
                HHHHH539 = CType(ba(11), Boolean) 'init local
                HHHHH540 = CType(ba(18), Boolean) 'valid managed module
                HHHHH538 = CType(ba(20), Boolean) 'final instance constructor
            Catch ex As Exception
            End Try
        End Sub
    End Structure
End Class
