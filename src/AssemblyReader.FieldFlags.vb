Imports System.BitConverter
Imports System.Collections

Partial Public Class AssemblyReader
    Public Structure FieldFlags
        Public IsCompilerControlled As Boolean 'Compilercontrolled
        Public IsPrivate As Boolean 'private
        Public IsFamANDAssem As Boolean 'famandassem
        Public IsAssembly As Boolean 'assembly
        Public IsFamily As Boolean 'family
        Public IsFamORAssem As Boolean 'famorassem
        Public IsPublic As Boolean 'public
        Public IsStatic As Boolean 'Static
        Public IsInitOnly As Boolean 'InitOnly
        Public IsLiteral As Boolean 'Literal
        Public IsNotSerialized As Boolean 'NotSerialzed
        Public IsReuseSlot As Boolean 'ReuseSlot
        Public IsRTSpecialName As Boolean 'Runtemspeciatname
        Public HasFieldMarshal As Boolean 'HasFielfMARSHAL
        Public IsPinvokeImpl As Boolean 'PINvokeImpl
        Public HasDefault As Boolean 'HASDEFAULT
        Public HasFieldRVA As Boolean 'HASFIELDRVA

        Public Sub New(ByVal Flags As UInt16)
            ' Any exception skips the remaining assignments and leaves those flags False.
            Try
                Dim result As UInt16 = 0
                Try
                    ' This keeps the low three bits as a value from 0 to 7. For Flags = &H0016 the
                    ' result is 6, and bit 4 also sets IsStatic.
                    result = Flags << 13 >> 13
                Catch ex As Exception
                End Try

                ' No case handles 7, which leaves all seven of these flags False.
                Select Case result
                    Case &H0 : IsCompilerControlled = True
                    Case &H1 : IsPrivate = True
                    Case &H2 : IsFamANDAssem = True
                    Case &H3 : IsAssembly = True
                    Case &H4 : IsFamily = True
                    Case &H5 : IsFamORAssem = True
                    Case &H6 : IsPublic = True
                End Select
                ' Assignments follow bit order, not declaration order: bit 8 feeds HasFieldRVA and
                ' bit 9 feeds IsReuseSlot. Bits 11 and 14 are read by nothing.
                Dim ba As New BitArray(GetBytes(Flags))
                IsStatic = ba(4)
                IsInitOnly = ba(5)
                IsLiteral = ba(6)
                IsNotSerialized = ba(7)
                HasFieldRVA = ba(8)
                IsReuseSlot = ba(9)
                IsRTSpecialName = ba(10)
                HasFieldMarshal = ba(12)
                IsPinvokeImpl = ba(13)
                HasDefault = ba(15)
            Catch ex As Exception
            End Try
        End Sub
    End Structure
End Class
