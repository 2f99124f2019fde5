' Part of the Excel stand-in (stubs/Excel), compiled into each project that releases Excel objects
' (DevClassLib, PhoneSearch) by a <Compile Include="...\stubs\Excel\ComRelease\Marshal.vb" /> line.
' The stand-in's objects are plain .NET objects, and Mono's Marshal.ReleaseComObject throws for any
' object that is not a COM wrapper. This type has the framework Marshal's full name, and VB binds
' a name to a type of the project's own source before a referenced one, so each
' Marshal.ReleaseComObject(x) and System.Runtime.InteropServices.Marshal.ReleaseComObject(x) of the
' project lands here as written. There is no COM reference to drop: 0 references remain.
Namespace Global.System.Runtime.InteropServices
    Friend NotInheritable Class Marshal
        Public Shared Function ReleaseComObject(o As Object) As Integer
            Return 0
        End Function
    End Class
End Namespace
