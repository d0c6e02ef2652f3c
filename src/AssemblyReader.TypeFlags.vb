Imports System.BitConverter
Imports System.Collections

Partial Public Class AssemblyReader
    Public Structure TypeFlags
        Public IsPrivateScope As Boolean 'PrivateScope
        Public IsPrivate As Boolean 'Private
        Public IsFamANDAssem As Boolean 'FamANDAssem
        Public IsAssembly As Boolean 'Assembly
        Public IsFamily As Boolean 'Family
        Public IsFamORAssem As Boolean 'FamORAssem
        Public IsPublic As Boolean 'Public
        Public IsMaskAccess As Boolean 'MaskAccess
        Public IsConcrete As Boolean 'Concerete
        Public IsSealed As Boolean 'Sealed
        Public IsAbstract As Boolean 'Abstract
        Public IsClass As Boolean 'Class
        Public IsValueType As Boolean 'Valuedtype
        Public IsSpecialName As Boolean 'SpeciallName
        Public IsBeforeFieldInit As Boolean 'BeforeFieldInit
        Public IsEnum As Boolean 'Enum
        Public IsStruct As Boolean 'Struct
        Public IsDelegate As Boolean 'Delegate
        Public IsUnknown As Boolean 'unknown
        Public IsInitLocal As Boolean 'InitLocal
        Public IsValidManagedModule As Boolean 'valid managed module

        Public Sub New(ByVal Flags As UInt32)
            Try
                Dim result As UInt16 = 0
                Try
                    ' A UInt16 shift count is masked to its low four bits, so 26 + 3 = 29 shifts
                    ' by 13 and keeps the low three bits. For Flags = &H0081 the result is 1.
                    result = CType(Flags And &HFFFF, UInt16) << (26 + 3) >> (26 + 3)
                Catch ex As Exception
                End Try
                ' Value 7 has a case here, so every result from 0 to 7 sets exactly one of these
                ' eight flags.
                Select Case result
                    Case &H0 : IsPrivateScope = True
                    Case &H1 : IsPrivate = True
                    Case &H2 : IsFamANDAssem = True
                    Case &H3 : IsAssembly = True
                    Case &H4 : IsFamily = True
                    Case &H5 : IsFamORAssem = True
                    Case &H6 : IsPublic = True
                    Case &H7 : IsMaskAccess = True
                End Select
                ' Four bytes from GetBytes give ba indexes 0 to 31, so ba(18) and ba(20) stay in
                ' range.
                Dim ba As New BitArray(GetBytes(Flags))
                ' A Boolean compared with 0 is True only when clear, so this holds only when bits
                ' 3 and 4 are both clear.
                If ba(3) = 0 And ba(4) = 0 Then IsConcrete = True
                IsSealed = ba(3) 'sealed
                IsAbstract = ba(4) 'abstract
                ' Once this point is reached, exactly one of IsClass and IsValueType is set, chosen
                ' by bit 5.
                If ba(5) Then
                    IsValueType = True
                Else
                    IsClass = True
                End If
                IsSpecialName = ba(7)
                IsBeforeFieldInit = ba(8) 'static ctor
                IsEnum = ba(10) 'enum
                IsStruct = ba(12) 'struct
                IsDelegate = ba(13) 'delegate
                IsInitLocal = ba(11) 'init local
                IsValidManagedModule = ba(18) 'valid managed module
                IsUnknown = ba(20) 'final instance constructor
            Catch ex As Exception
            End Try
        End Sub
    End Structure
End Class
