' Splits text one token at a time. GetToken reads characters from either end until it meets a
' separator, optionally consuming them from the ByRef text, so repeated calls walk through a
' string. RemoveDoubleSpaces collapses runs of spaces.
Namespace Std.Utilities.TextParser

    Public Class TextParser_Cls
        Public Enum ParserDirection_Enum
            LeftToRight = 0
            RightToLeft = 1
        End Enum

        Public Shared Function GetToken(ByRef str_Text As String, Optional ByVal str_Separators As String = " ,!@#$%^&*()-+=\/{}[]|:;""'<>?", Optional ByVal boo_RemoveFromText As Boolean = True, Optional boo_ReturnSeparator As Boolean = False, Optional ByVal enm_Direction As ParserDirection_Enum = ParserDirection_Enum.LeftToRight) As String
            Dim int_CharPtr As Integer
            Dim str_Token As String = ""
            Dim boo_SepFound As Boolean = False

            Select Case enm_Direction
                ' Mid is 1-based, so the pointer runs from 1 to the length.
                Case ParserDirection_Enum.LeftToRight : int_CharPtr = 1
                Case ParserDirection_Enum.RightToLeft : int_CharPtr = str_Text.Length
            End Select

            While str_Text <> "" And int_CharPtr >= 1 And int_CharPtr <= str_Text.Length
                Dim chr_Char As String = Mid(str_Text, int_CharPtr, 1)
                If boo_RemoveFromText Then
                    Select Case enm_Direction
                        ' When consuming, the text shrinks at each step, so the pointer stays at 1
                        ' left to right or is reset to the new last position right to left.
                        Case ParserDirection_Enum.LeftToRight : str_Text = Mid(str_Text, 2)
                        Case ParserDirection_Enum.RightToLeft
                            If str_Text.Length > 0 Then str_Text = Mid(str_Text, 1, str_Text.Length - 1)
                            int_CharPtr = str_Text.Length
                    End Select
                Else
                    Select Case enm_Direction
                        Case ParserDirection_Enum.LeftToRight : int_CharPtr += 1
                        Case ParserDirection_Enum.RightToLeft : int_CharPtr -= 1
                    End Select
                End If
                ' Separator matching is case-insensitive; a matched separator is consumed from the
                ' text too, but kept in the token only if boo_ReturnSeparator. Example: "a.b.c"
                ' right to left with "." returns "c" and leaves "a.b". With no separator the whole
                ' text is returned and, if consuming, the text becomes empty.
                If InStr(str_Separators, chr_Char, CompareMethod.Text) Then
                    int_CharPtr = -1
                    If Not boo_ReturnSeparator Then chr_Char = ""
                    boo_SepFound = True
                End If
                Select Case enm_Direction
                    Case ParserDirection_Enum.LeftToRight : str_Token += chr_Char
                    Case ParserDirection_Enum.RightToLeft : str_Token = chr_Char + str_Token
                End Select
                If boo_SepFound Then Exit While
            End While

            Return str_Token
        End Function

        Public Shared Function RemoveDoubleSpaces(ByVal str_Origin As String) As String
            Try
                ' Replace makes a single pass, so four spaces become two, then one; the loop
                ' repeats until no pair remains.
                While InStr(str_Origin, "  ") > 0
                    str_Origin = Replace(str_Origin, "  ", " ")
                End While
                Return str_Origin
            Catch ex As Exception
                Return ""
            End Try
        End Function
    End Class

End Namespace
