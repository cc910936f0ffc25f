' Creates objects by class name through reflection and calls their methods by name. The name-only
' NewObject first asks the assembly that called it. Failing that, it searches the startup folder
' for DLLs named after ever-shorter dotted prefixes of the class name and hands each path to the
' file overload, which loads the assembly and passes it to the assembly overload. Each NewObject
' overload returns Nothing instead of throwing.
Imports drabeLia.Std.Utilities.TextParser
Imports System.Reflection

Namespace Std.Utilities.LateBinding

    Public Class ObjectCreator_Cls
        Public Shared Function NewObject(ByVal str_ClassName As String) As Object
            Try
                Dim obj_target As Object = System.Reflection.Assembly.GetCallingAssembly().CreateInstance(str_ClassName)
                If Not obj_target Is Nothing Then Return obj_target

                Dim str_temp As String = str_ClassName

                While str_temp <> ""
                    Dim obj_dlls As String() = System.IO.Directory.GetFiles(Application.StartupPath, str_temp & "*.dll")

                    If obj_dlls.Length > 0 Then
                        ' Files are tried from the last in sorted order back to the first, and the
                        ' first instance created is returned.
                        Array.Sort(obj_dlls)
                        For int_CurFileNo As Integer = obj_dlls.Length - 1 To 0 Step -1
                            obj_target = NewObject(obj_dlls(int_CurFileNo), str_ClassName)
                            If Not obj_target Is Nothing Then Return obj_target
                        Next
                    End If
                    ' Drops the last dotted segment, so Lib.Sales.Order searches
                    ' Lib.Sales.Order*.dll, then Lib.Sales*.dll, then Lib*.dll, and the loop ends
                    ' once the name is empty.
                    TextParser_Cls.GetToken(str_temp, ".", True, False, TextParser_Cls.ParserDirection_Enum.RightToLeft)
                End While

            Catch ex As Exception

            End Try
            Return Nothing
        End Function

        Public Shared Function NewObject(ByVal str_AssemblyFileName As String, ByVal str_ClassName As String) As Object
            Try
                Dim obj_Assembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFile(str_AssemblyFileName)
                Return NewObject(obj_Assembly, str_ClassName)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Shared Function NewObject(ByVal obj_Assembly As Reflection.Assembly, ByVal str_ClassName As String) As Object
            Try
                Return obj_Assembly.CreateInstance(str_ClassName)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Shared Function InvokeMethod(ByVal obj_Instance As Object, ByVal str_Method As String, ByVal ParamArray obj_Param() As Object) As Object
            Dim obj_Method As System.Reflection.MethodInfo = obj_Instance.GetType.GetMethod(str_Method, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.InvokeMethod)
            Return obj_Method.Invoke(obj_Instance, obj_Param)
        End Function
    End Class

End Namespace
