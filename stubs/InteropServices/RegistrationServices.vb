' Stand-in for System.Runtime.InteropServices.RegistrationServices, Windows' registration of .NET classes for COM,
' which these machines lack (Mono's RegisterAssembly throws NotImplementedException). Compiled into torteza.exe,
' where the /asmreg and /unasmreg jobs bind to it. Only the two members called: the keys a COM client reads go to
' HKEY_CLASSES_ROOT in the registry that Mono keeps.
Namespace Global.System.Runtime.InteropServices
    Public Class RegistrationServices

        ''' <summary>
        ''' Writes HKCR\ProgId\CLSID and HKCR\CLSID\{class id} (ProgId, InprocServer32 with Class, Assembly and, with
        ''' SetCodeBase, CodeBase) for each class that COM sees; False when the assembly has none.
        ''' </summary>
        Public Function RegisterAssembly(ByVal assembly As Reflection.Assembly, ByVal flags As AssemblyRegistrationFlags) As Boolean
            Dim classes As List(Of Type) = ComClasses(assembly)
            For Each t As Type In classes
                Dim clsid As String = t.GUID.ToString("B").ToUpperInvariant()
                Dim progId As String = Marshal.GenerateProgIdForType(t)
                Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(progId)
                    key.SetValue("", t.FullName)
                    key.CreateSubKey("CLSID").SetValue("", clsid)
                End Using
                Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("CLSID\" & clsid)
                    key.SetValue("", t.FullName)
                    key.CreateSubKey("ProgId").SetValue("", progId)
                    Dim server As Microsoft.Win32.RegistryKey = key.CreateSubKey("InprocServer32")
                    server.SetValue("", "mscoree.dll")
                    server.SetValue("Class", t.FullName)
                    server.SetValue("Assembly", assembly.FullName)
                    If (flags And AssemblyRegistrationFlags.SetCodeBase) <> 0 Then server.SetValue("CodeBase", assembly.CodeBase)
                End Using
            Next
            Return classes.Count > 0
        End Function

        ''' <summary>Removes the keys RegisterAssembly writes; False when the assembly has no class that COM sees.</summary>
        Public Function UnregisterAssembly(ByVal assembly As Reflection.Assembly) As Boolean
            Dim classes As List(Of Type) = ComClasses(assembly)
            For Each t As Type In classes
                Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree(Marshal.GenerateProgIdForType(t), False)
                Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree("CLSID\" & t.GUID.ToString("B").ToUpperInvariant(), False)
            Next
            Return classes.Count > 0
        End Function

        ''' <summary>
        ''' The public classes that COM can create: not abstract, with a public constructor without arguments, COM-visible,
        ''' with a class id (Mono gives Guid.Empty for a class without a Guid attribute: it has none here).
        ''' </summary>
        Private Shared Function ComClasses(ByVal assembly As Reflection.Assembly) As List(Of Type)
            Dim classes As New List(Of Type)
            For Each t As Type In assembly.GetExportedTypes()
                ' ComVisible of the class, else of the assembly, else visible (Mono lacks Marshal.IsTypeVisibleFromCom).
                Dim visible As ComVisibleAttribute = If(Attribute.GetCustomAttribute(t, GetType(ComVisibleAttribute)), Attribute.GetCustomAttribute(assembly, GetType(ComVisibleAttribute)))
                If t.IsClass AndAlso Not t.IsAbstract AndAlso t.GetConstructor(Type.EmptyTypes) IsNot Nothing AndAlso (visible Is Nothing OrElse visible.Value) AndAlso t.GUID <> Guid.Empty Then classes.Add(t)
            Next
            Return classes
        End Function
    End Class
End Namespace
