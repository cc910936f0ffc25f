Namespace Std.Utilities.TextLogger

    ''' <summary>
    ''' Appends one fixed-width line per Write to a text log file, with the fields added by AddField.
    ''' </summary>
    Public Class TextLogger_Cls
        Public Lboo_AddDateBeforeFileName As Boolean = False
        Public Lstr_LogDir As String = ""
        Public Lstr_LogFileName As String = ""
        ''' <summary>
        ''' Widths are kept in the order AddField is called and the names are dropped, so the Nth
        ''' width applies to the Nth value given to Write.
        ''' </summary>
        Private Llst_Widths As New List(Of Integer)

        Public Sub AddField(ByVal str_Name As String, ByVal int_Width As Integer)
            Llst_Widths.Add(int_Width)
        End Sub

        Public Sub Write(ByVal ParamArray obj_Values() As Object)
            Dim str_Line As String = ""
            For int_Idx As Integer = 0 To obj_Values.Length - 1
                Dim str_Value As String = Convert.ToString(obj_Values(int_Idx))
                ' Values are padded or cut to their width, e.g. "ABCDEFG" at width 5 gives
                ' "ABCDE"; values past the last added field are written whole.
                If int_Idx < Llst_Widths.Count Then str_Value = str_Value.PadRight(Llst_Widths(int_Idx)).Substring(0, Llst_Widths(int_Idx))
                str_Line &= str_Value
            Next
            Dim str_FileName As String = Lstr_LogFileName
            ' The date prefix makes a separate file for each day.
            If Lboo_AddDateBeforeFileName Then str_FileName = Now.ToString("yyyyMMdd") & "_" & str_FileName
            System.IO.Directory.CreateDirectory(System.IO.Path.GetFullPath(Lstr_LogDir))
            System.IO.File.AppendAllText(System.IO.Path.Combine(System.IO.Path.GetFullPath(Lstr_LogDir), str_FileName), str_Line & vbCrLf)
        End Sub
    End Class

End Namespace
