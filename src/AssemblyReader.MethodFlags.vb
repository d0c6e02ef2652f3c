' Decodes a two-byte method attribute value into Boolean fields. Bits 0 to 2 select at most one of
' seven fields through Select Case. Bits 4 to 7 and 11 are read one by one from a BitArray built
' from the same value.
Imports System.BitConverter
Imports System.Collections

Partial Public Class AssemblyReader
    Partial Public Structure MethodFlags
        Public IsPublic As Boolean 'public
        Public IsPrivate As Boolean 'private
        Public IsProtected As Boolean 'protected
        Public IsInternal As Boolean 'internal
        Public IsReuseSlot As Boolean 'ReuseSlot
        Public IsRTSpecialName As Boolean 'Rtspeciatname
        Public IsPinvokeImpl As Boolean 'Pinvokeimpl
        Public HasSecurity As Boolean 'HasSecurity
        Public RequireSecObject As Boolean 'RequereSecObject
        Public IsUnmanagedExport As Boolean 'Unmanagedexport
        Public IsSynchronized As Boolean 'Synchronized
        Public HasImportTable As Boolean 'have import table

        Public Sub New(ByVal Flags As UInt16)
            Try
                Dim result As UInt16 = 0
                Try
                    ' Shifting the UInt16 left by 13 and then right by 13 keeps only bits 0 to 2.
                    ' For Flags = &H0086 the result is 6, which sets IsPinvokeImpl, and bit 7 of
                    ' the same value then sets IsSynchronized. A result of 7 sets none of the
                    ' seven fields.
                    result = Flags << 13 >> 13
                Catch ex As Exception
                End Try

                Select Case result
                    Case &H0 : IsPublic = True
                    Case &H1 : IsPrivate = True
                    Case &H2 : IsProtected = True
                    Case &H3 : IsInternal = True
                    Case &H4 : IsReuseSlot = True
                    Case &H5 : IsRTSpecialName = True
                    Case &H6 : IsPinvokeImpl = True
                End Select
                Dim ba As New BitArray(GetBytes(Flags))
                HasSecurity = ba(4)
                RequireSecObject = ba(5)
                IsUnmanagedExport = ba(6)
                IsSynchronized = ba(7)
                HasImportTable = ba(11) 'has import table
            Catch ex As Exception
            End Try
        End Sub
    End Structure
End Class
