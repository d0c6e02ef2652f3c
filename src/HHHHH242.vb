Imports System.BitConverter
Imports System.Collections

Partial Public Class HHHHH156
    Partial Public Structure HHHHH242
        Public HHHHH508 As Boolean 'public
        Public HHHHH509 As Boolean 'private
        Public HHHHH510 As Boolean 'protected
        Public HHHHH511 As Boolean 'internal
        Public HHHHH512 As Boolean 'ReuseSlot
        Public HHHHH513 As Boolean 'Rtspeciatname
        Public HHHHH514 As Boolean 'Pinvokeimpl
        Public HHHHH515 As Boolean 'HasSecurity
        Public HHHHH516 As Boolean 'RequereSecObject
        Public HHHHH517 As Boolean 'Unmanagedexport
        Public HHHHH518 As Boolean 'Synchronized
        Public HHHHH519 As Boolean 'have import table

        Public Sub New(ByVal Flags As UInt16)
            Try
                Dim result As UInt16 = 0
                Try
                    ' This keeps the low three bits: shifting a UInt16 left 13 drops the rest, and
                    ' shifting back restores them. For Flags = &H0086 the result is 6.
                    result = CType((CType((CType((Flags << 13), UInt16) >> 13), UInt16)), UShort)
                    UInt16.Parse(CType(CType((Flags >> 3), UInt16) << 3, UInt16))
                Catch ex As Exception
                End Try

                ' Only values 0 to 6 have a case, so a result of 7 leaves all seven of these flags
                ' False.
                Select Case result
                    Case &H0 : HHHHH508 = True
                    Case &H1 : HHHHH509 = True
                    Case &H2 : HHHHH510 = True
                    Case &H3 : HHHHH511 = True
                    Case &H4 : HHHHH512 = True
                    Case &H5 : HHHHH513 = True
                    Case &H6 : HHHHH514 = True
                End Select
                ' GetBytes gives two bytes, lowest first, so ba(n) is bit n of Flags, with indexes
                ' 0 to 15.
                Dim ba As New BitArray(GetBytes(Flags))
                HHHHH515 = CType(ba(4), Boolean)
                HHHHH516 = CType(ba(5), Boolean)
                HHHHH517 = CType(ba(6), Boolean)
                HHHHH518 = CType(ba(7), Boolean)
                HHHHH519 = CType(ba(11), Boolean) 'has import table
            Catch ex As Exception
            End Try
        End Sub
    End Structure
End Class
