' Tests whether a type matches another by full name, optionally walking up the first type's
' BaseType chain until a match is found or no base type remains; interfaces are not consulted.
Namespace Std.Utilities.LateBinding

    Public Class ObjectTypeChecker_Cls
        Public Shared Function IsSameType(ByVal typ_1 As Type, ByVal typ_IsThis As Type, ByVal boo_IncludeBaseTypeOf1 As Boolean) As Boolean
            If typ_1.FullName = typ_IsThis.FullName Then
                Return True
            ElseIf boo_IncludeBaseTypeOf1 AndAlso typ_1.BaseType IsNot Nothing Then
                Return IsSameType(typ_1.BaseType, typ_IsThis, boo_IncludeBaseTypeOf1)
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Same test against a type name string, compared case-insensitively through ToUpper.
        ''' </summary>
        Public Shared Function IsSameType(ByVal typ_1 As Type, ByVal str_IsThisType As String, ByVal boo_IncludeBaseTypeOf1 As Boolean) As Boolean
            If typ_1.FullName.ToUpper = str_IsThisType.ToUpper Then
                Return True
            ElseIf boo_IncludeBaseTypeOf1 AndAlso typ_1.BaseType IsNot Nothing Then
                Return IsSameType(typ_1.BaseType, str_IsThisType, boo_IncludeBaseTypeOf1)
            Else
                Return False
            End If
        End Function
    End Class

End Namespace
