' Stand-in for Microsoft.VisualBasic's Dir(path) on Mono, whose copy does not map the backslash paths the program
' names (MONO_IOMAP maps them for the other file calls, not for Dir): the path is handed on with the platform's
' separator. Project code reaches this module before the library's FileSystem module.
Module FileSystemDir
    Public Function Dir(ByVal PathName As String, Optional ByVal Attributes As FileAttribute = FileAttribute.Normal) As String
        Return FileSystem.Dir(PathName.Replace("\"c, IO.Path.DirectorySeparatorChar), Attributes)
    End Function
End Module
