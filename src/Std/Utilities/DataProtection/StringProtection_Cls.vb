Imports System.Runtime.CompilerServices
Namespace Std.Utilities.DataProtection
''' <summary>
''' Turns strings into hex text and back by XOR chaining, using either a built-in key table or a key
''' supplied by the caller.
''' </summary>
Public Class StringProtection_Cls
    ''' <summary>
    ''' Each character code is XORed with the key byte at position i and with the previous output
    ''' value, so every output depends on all the characters before it. Right keeps exactly two hex
    ''' digits per character, so the output is always twice the input length.
    ''' </summary>
    Public Shared Function Encrypt(ByVal str_Orginal As String) As String
        Dim str_Encrypted As String = ""
        Dim i As Integer = 0
        Dim int_Code As Integer = 0
        Dim int_PrvCode As Integer = 0
        Dim byte_EncryptCode(7) As Byte
        byte_EncryptCode(0) = 0
        byte_EncryptCode(1) = 0
        byte_EncryptCode(2) = 0
        byte_EncryptCode(3) = 0
        byte_EncryptCode(4) = 0
        byte_EncryptCode(5) = 0
        byte_EncryptCode(6) = 0
        ' Any exception ends the loop, and the hex built so far is returned.
        Try
            Do While (str_Orginal <> "")
                int_Code = Asc(Mid$(str_Orginal, 1, 1))
                int_PrvCode = int_Code Xor byte_EncryptCode(i) Xor int_PrvCode
                str_Encrypted += Right("00" & Hex(int_PrvCode), 2)
                ' The key index cycles through positions 0 to 6.
                i = (i + 1) Mod 7
                str_Orginal = Mid(str_Orginal, 2)
            Loop
        Catch ex As Exception
        End Try
        Return str_Encrypted
    End Function
    Public Shared Function Encrypt(ByVal str_Orginal As String, ByVal str_EncryptCode As String) As String
        ' A Nothing or empty key returns the input unchanged, not as hex.
        If str_EncryptCode Is Nothing OrElse str_EncryptCode = "" Then
            Return str_Orginal
        End If

        Dim str_Encrypted As String = ""
        Dim i As Integer = 0
        Dim int_Code As Integer = 0
        Dim int_PrvCode As Integer = 0
        Dim int_EncryptCode_Length As Integer = 0
        Dim byte_EncryptCode() As Byte = System.Text.Encoding.ASCII.GetBytes(str_EncryptCode.ToCharArray())
        int_EncryptCode_Length = byte_EncryptCode.Length
        Try
            Do While str_Orginal <> "" AndAlso str_EncryptCode <> ""
                int_Code = Asc(Mid$(str_Orginal, 1, 1))
                ' Worked example with key "AB" (65, 66) and text "Hi": 'H' gives 72 Xor 65 Xor 0 =
                ' 9, written "09"; 'i' gives 105 Xor 66 Xor 9 = 34, written "22"; the result is
                ' "0922".
                int_PrvCode = int_Code Xor byte_EncryptCode(i) Xor int_PrvCode
                str_Encrypted += Right("00" & Hex(int_PrvCode), 2)
                ' The index wraps at the key's length, so a key shorter than the text is reused
                ' from its start.
                i = (i + 1) Mod int_EncryptCode_Length
                str_Orginal = Mid(str_Orginal, 2)
            Loop
        Catch ex As Exception
        End Try
        Return str_Encrypted
    End Function

    ''' <summary>
    ''' Reverses Encrypt. It reads two hex digits at a time and XORs them with the same key byte and
    ''' the previous encrypted value to get each character back.
    ''' </summary>
    Public Shared Function Decrypt(ByVal str_Encrypted As String) As String
        Dim str_Orginal As String = ""
        Dim i As Integer = 0
        Dim int_Code As Integer = 0
        Dim int_PrvCode As Integer = 0
        Dim int_ThisCode As Integer = 0
        Dim byte_EncryptCode(7) As Byte

        byte_EncryptCode(0) = 0
        byte_EncryptCode(1) = 0
        byte_EncryptCode(2) = 0
        byte_EncryptCode(3) = 0
        byte_EncryptCode(4) = 0
        byte_EncryptCode(5) = 0
        byte_EncryptCode(6) = 0

        Try
            ' The loop needs at least two characters left, so a single trailing hex digit is
            ' ignored.
            Do While str_Encrypted.Length > 1
                ' A pair that isn't hex makes CInt throw; the Catch below ends decoding and
                ' returns the characters decoded so far.
                int_ThisCode = CInt("&H" & Mid(str_Encrypted, 1, 2))
                int_Code = int_ThisCode Xor byte_EncryptCode(i) Xor int_PrvCode
                str_Orginal += Chr(int_Code)
                i = (i + 1) Mod 7
                str_Encrypted = Mid(str_Encrypted, 3)
                ' Updating the chain value only after it has been used mirrors Encrypt, where the
                ' previous value is the hex output, not the plain character.
                int_PrvCode = int_ThisCode
            Loop
        Catch ex As Exception
        End Try

        Return str_Orginal
    End Function

    ''' <summary>
    ''' Worked example: "0922" with key "AB" gives 9 Xor 65 Xor 0 = 72 'H', then 34 Xor 66 Xor 9 =
    ''' 105 'i', returning "Hi". The key and its wrap length must match the ones Encrypt used.
    ''' </summary>
    Public Shared Function Decrypt(ByVal str_Encrypted As String, ByVal str_EncryptCode As String) As String
        Dim str_Orginal As String = ""
        Dim i As Integer = 0
        Dim int_Code As Integer = 0
        Dim int_PrvCode As Integer = 0
        Dim int_ThisCode As Integer = 0
        Dim int_EncryptCode_Length As Integer = 0
        Dim byte_EncryptCode() As Byte = System.Text.Encoding.ASCII.GetBytes(str_EncryptCode.ToCharArray())
        int_EncryptCode_Length = byte_EncryptCode.Length
        Try
            Do While str_Encrypted.Length > 1
                int_ThisCode = CInt("&H" & Mid(str_Encrypted, 1, 2))
                int_Code = int_ThisCode Xor byte_EncryptCode(i) Xor int_PrvCode
                str_Orginal += Chr(int_Code)
                i = (i + 1) Mod int_EncryptCode_Length
                str_Encrypted = Mid(str_Encrypted, 3)
                int_PrvCode = int_ThisCode
            Loop
        Catch ex As Exception
        End Try

        Return str_Orginal
    End Function
End Class
End Namespace
