' Appends one row per call to a log file named after the machine, with four columns of fixed
' widths. Any error, including a failure to log, is swallowed, so callers never see an exception.
Imports System.Runtime.InteropServices

Namespace Std.Utilities.TextLogger

    <CLSCompliant(True)> _
    Public Class VisionLogger_Cls
        Private Shared Lfs_VisionLog As System.IO.StreamWriter
        Private Shared Lmutex_LogFileWriter As New Threading.Mutex

        Public Sub New()
            Lfs_VisionLog = Nothing
        End Sub

        Public Shared Sub Write(ByVal str_Machine As String, ByVal int_Seq As Integer, ByVal str_ResultDate As String, ByVal str_NumericCalc As String)
            Try

                Dim obj_PNP As New TextLogger_Cls
                obj_PNP.Lboo_AddDateBeforeFileName = True
                ' The executable's full path plus ..\logs resolves to a logs folder beside the
                ' executable, since .. steps out of the file name.
                obj_PNP.Lstr_LogDir = System.IO.Path.Combine(Application.ExecutablePath(), "..\logs")
                obj_PNP.Lstr_LogFileName = str_Machine & ".txt"

                obj_PNP.AddField("PC Date/Time", 25)
                obj_PNP.AddField("Sequence", 10)
                obj_PNP.AddField("Vision Date/Time", 25)
                obj_PNP.AddField("Numerical Calc", 25)
                obj_PNP.Write(Now.ToString("yyyy-MM-dd HH:mm:ss"), int_Seq.ToString, str_ResultDate, str_NumericCalc)

            Catch ex As Exception

            End Try
        End Sub
    End Class

End Namespace
