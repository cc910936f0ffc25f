Namespace Std.Utilities.DataConverter

    Public Class DataConverter_Cls
        ''' <summary>
        ''' Rebuilds an IEEE 754 double: sign bit 63, 11 exponent bits biased by 1023, 52 fraction
        ''' bits with an implied leading 1. &amp;H3FF8000000000000 gives exponent 0, fraction 1.5,
        ''' result 1.5. An exponent field of 0 (zero, denormals) has no leading 1 and exponent -1022;
        ''' one of all ones is infinity, or NaN when fraction bits are set.
        ''' </summary>
        Public Shared Function GetDoubleFrom8Bytes(ByVal int64_From As Int64) As Double
            Dim boo_Neg As Boolean = (&H8000000000000000 And int64_From) <> 0
            Dim int64_Fraction As Int64
            Dim int32_Exponent As Int32 = ((&H7FF0000000000000 And int64_From) >> 52) - 1023
            Dim db_Fraction As Double = 1 / 2
            Dim db_Value As Double = IIf(int32_Exponent = -1023, 0, 1)
            If int32_Exponent = -1023 Then int32_Exponent = -1022

            int64_Fraction = &H8000000000000
            ' Bits are read from the highest down, each worth half the previous: bit 51 adds 1/2,
            ' bit 50 adds 1/4.
            While int64_Fraction > 0
                If (int64_Fraction And int64_From) Then db_Value += db_Fraction
                int64_Fraction >>= 1
                db_Fraction /= 2
            End While

            Dim db_Ret As Double = Math.Pow(2, int32_Exponent) * db_Value
            If int32_Exponent = 1024 Then db_Ret = IIf(db_Value = 1, Double.PositiveInfinity, Double.NaN)
            If Not boo_Neg Then Return db_Ret Else Return -1 * db_Ret
        End Function

        ''' <summary>
        ''' Single version: sign bit 31, 8 exponent bits biased by 127, 23 fraction bits.
        ''' &amp;H40400000 gives exponent 1, fraction 1.5, result 3. Zero, denormals, infinity and
        ''' NaN as in the double version, with exponent -126 for an exponent field of 0.
        ''' </summary>
        Public Shared Function GetSingleFrom4Bytes(ByVal int32_From As Int32) As Single
            Dim boo_Neg As Boolean = (&H80000000 And int32_From) <> 0
            Dim int32_Fraction As Int32
            Dim int32_Exponent As Int32 = ((&H7F800000 And int32_From) >> 23) - 127
            Dim db_Fraction As Double = 1 / 2
            Dim db_Value As Double = IIf(int32_Exponent = -127, 0, 1)
            If int32_Exponent = -127 Then int32_Exponent = -126

            int32_Fraction = &H400000
            While int32_Fraction > 0
                If (int32_Fraction And int32_From) Then db_Value += db_Fraction
                int32_Fraction >>= 1
                db_Fraction /= 2
            End While

            Dim db_Ret As Single = Math.Pow(2, int32_Exponent) * db_Value
            If int32_Exponent = 128 Then db_Ret = IIf(db_Value = 1, Single.PositiveInfinity, Single.NaN)
            If Not boo_Neg Then Return db_Ret Else Return -1 * db_Ret
        End Function

    End Class

End Namespace
