' Saves objects as XML with XmlSerializer and reads them back, either through a named file or, for
' char arrays, through a temporary file that is written, read and then deleted. The char array
' methods call SerializeIntoFile and DeserializeFromFile. Failures are rethrown wrapped in a new
' Exception that carries the original as its inner exception.
Imports System.IO
Imports System.Text

Namespace Std.Utilities.Serializer

    Public Class MySerializer_Cls
        Public Shared Sub SerializeIntoFile(ByVal str_FileName As String, ByVal obj_Target As Object)
            Try
                Dim str_Dir As String = IO.Path.GetDirectoryName(str_FileName)

                ' A bare file name gives an empty directory, so nothing is created and the current
                ' directory is used.
                If str_Dir <> "" AndAlso Not IO.Directory.Exists(str_Dir) Then IO.Directory.CreateDirectory(str_Dir)

                Dim obj_Serializer As New System.Xml.Serialization.XmlSerializer(obj_Target.GetType)
                ' FileMode.Create truncates any existing file of that name.
                Dim obj_FileStream As New System.IO.FileStream(str_FileName, System.IO.FileMode.Create)
                Try
                    obj_Serializer.Serialize(obj_FileStream, obj_Target)
                Catch ex As Exception
                    Throw ex
                Finally
                    obj_FileStream.Close()
                End Try
            Catch ex As Exception
                Throw New Exception("Failed to serialized and save into file", ex)
            End Try
        End Sub

        Public Shared Function DeserializeFromFile(ByVal str_FileName As String, ByVal type_Target As Type) As Object
            Try
                Dim obj_Serializer As New System.Xml.Serialization.XmlSerializer(type_Target)
                ' FileMode.Open throws when the file is missing, and that surfaces as the wrapped
                ' exception.
                Dim obj_FileStream As New System.IO.FileStream(str_FileName, System.IO.FileMode.Open)
                Try
                    Dim obj_Settings As New System.Xml.XmlReaderSettings
                    ' A document containing a DTD makes the read fail, and with no resolver no
                    ' external resources are fetched.
                    obj_Settings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
                    obj_Settings.XmlResolver = Nothing
                    Return obj_Serializer.Deserialize(System.Xml.XmlReader.Create(obj_FileStream, obj_Settings))
                Catch ex As Exception
                    Throw ex
                Finally
                    obj_FileStream.Close()
                End Try
            Catch ex As Exception
                Throw New Exception("Failed to deserialized from file into target type", ex)
            End Try
        End Function

        Public Shared Function SerializeToCharArray(ByVal obj_Target As Object) As Char()
            Dim str_TempFile As String = ""
            Try
                ' GetTempFileName creates an empty file, which SerializeIntoFile then overwrites.
                str_TempFile = My.Computer.FileSystem.GetTempFileName
                SerializeIntoFile(str_TempFile, obj_Target)
                With New FileStream(str_TempFile, FileMode.Open)
                    Dim bytes() As Byte
                    ' A zero-length result skips the Return, so the function ends with Nothing.
                    If .Length <> 0 Then
                        ReDim bytes(CInt(.Length) - 1)
                        .Read(bytes, 0, bytes.Length)
                        .Close()
                        .Dispose()
                        ' Decoded as UTF-8, the encoding the XML is written in.
                        Return Encoding.UTF8.GetChars(bytes)
                    End If
                End With
            Catch ex As Exception
                Throw New Exception("Failed to serialized and save into character array", ex)
            Finally
                ' Runs on success and failure alike, after the return value is computed; a failed
                ' delete is ignored so it cannot replace the result.
                If My.Computer.FileSystem.FileExists(str_TempFile) Then
                    Try
                        My.Computer.FileSystem.DeleteFile(str_TempFile)
                    Catch ex As Exception
                    End Try
                End If
            End Try
            Return Nothing
        End Function

        Public Shared Function DeserializeFromCharArray(ByVal chr_Source As Char(), ByVal type_Target As Type) As Object
            Dim str_TempFile As String = ""
            Try
                str_TempFile = My.Computer.FileSystem.GetTempFileName
                ' Append on the new, empty temp file writes from its start; if the file is not
                ' empty, nothing is written and the function returns Nothing.
                With New FileStream(str_TempFile, FileMode.Append)
                    If .Length = 0 Then
                        ' Encoded as UTF-8 to match SerializeToCharArray.
                        Dim bytes() As Byte = Encoding.UTF8.GetBytes(chr_Source)
                        .Write(bytes, 0, bytes.Length)
                        .Flush()
                        .Close()
                        .Dispose()
                        ' The write handle is closed first so that DeserializeFromFile can open
                        ' the same file.
                        Return DeserializeFromFile(str_TempFile, type_Target)
                    End If
                End With
            Catch ex As Exception
                Throw New Exception("Failed to deserialized from character array", ex)
            Finally
                If My.Computer.FileSystem.FileExists(str_TempFile) Then
                    Try
                        My.Computer.FileSystem.DeleteFile(str_TempFile)
                    Catch ex As Exception
                    End Try
                End If
            End Try
            Return Nothing
        End Function

    End Class

End Namespace
