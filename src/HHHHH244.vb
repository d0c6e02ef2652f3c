Imports System.BitConverter
Imports System.Collections

Partial Public Class HHHHH156
    Public Structure HHHHH244
        Public HHHHH541 As Boolean 'Compilercontrolled
        Public HHHHH542 As Boolean 'private
        Public HHHHH543 As Boolean 'famandassem
        Public HHHHH544 As Boolean 'assembly
        Public HHHHH545 As Boolean 'family
        Public HHHHH546 As Boolean 'famorassem
        Public HHHHH547 As Boolean 'public
        Public HHHHH548 As Boolean 'Static
        Public HHHHH549 As Boolean 'InitOnly
        Public HHHHH550 As Boolean 'Literal
        Public HHHHH551 As Boolean 'NotSerialzed
        Public HHHHH552 As Boolean 'ReuseSlot
        Public HHHHH553 As Boolean 'Runtemspeciatname
        Public HHHHH554 As Boolean 'HasFielfMARSHAL
        Public HHHHH555 As Boolean 'PINvokeImpl
        Public HHHHH556 As Boolean 'HASDEFAULT
        Public HHHHH557 As Boolean 'HASFIELDRVA

        Public Sub New(ByVal Flags As UInt16)
            ' Any exception skips the remaining assignments and leaves those flags False.
            Try
                Dim result As UInt16 = 0
                Try
                    ' This keeps the low three bits as a value from 0 to 7. For Flags = &H0016 the
                    ' result is 6, and bit 4 also sets HHHHH548.
                    result = CType(Flags << 13, UInt16) >> 13
                    UInt16.Parse(CType((Flags >> 3) << 3, UInt16))
                Catch ex As Exception
                End Try

                ' No case handles 7, which leaves all seven of these flags False.
                Select Case result
                    Case &H0 : HHHHH541 = True
                    Case &H1 : HHHHH542 = True
                    Case &H2 : HHHHH543 = True
                    Case &H3 : HHHHH544 = True
                    Case &H4 : HHHHH545 = True
                    Case &H5 : HHHHH546 = True
                    Case &H6 : HHHHH547 = True
                End Select
                ' Assignments follow bit order, not declaration order: bit 8 feeds HHHHH557 and
                ' bit 9 feeds HHHHH552. Bits 11 and 14 are read by nothing.
                Dim ba As New BitArray(GetBytes(Flags))
                HHHHH548 = CType(ba(4), Boolean)
                HHHHH549 = CType(ba(5), Boolean)
                HHHHH550 = CType(ba(6), Boolean)
                HHHHH551 = CType(ba(7), Boolean)
                HHHHH557 = CType(ba(8), Boolean)
                HHHHH552 = CType(ba(9), Boolean)
                HHHHH553 = CType(ba(10), Boolean)
                HHHHH554 = CType(ba(12), Boolean)
                HHHHH555 = CType(ba(13), Boolean)
                HHHHH556 = CType(ba(15), Boolean)
            Catch ex As Exception
            End Try
        End Sub
    End Structure
End Class
