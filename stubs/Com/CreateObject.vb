' Stand-in for COM activation, which Mono lacks ("Cannot create ActiveX component"): compiled into
' a COM client, this CreateObject hides Visual Basic's and makes the class whose ProgId attribute,
' or whose full name, is the ProgId asked for, from the assemblies loaded or beside the program.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices

Public Module ComActivation
    Public Function CreateObject(ByVal ProgId As String, Optional ByVal ServerName As String = "") As Object
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        For Each file As String In Directory.GetFiles(folder, "*.dll")
            Try
                Assembly.LoadFrom(file)
            Catch ex As BadImageFormatException
            End Try
        Next
        For Each asm As Assembly In AppDomain.CurrentDomain.GetAssemblies()
            Dim types As Type()
            Try
                types = asm.GetTypes()
            Catch ex As ReflectionTypeLoadException
                types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
            End Try
            For Each t As Type In types
                Dim progIdAttribute As ProgIdAttribute = CType(Attribute.GetCustomAttribute(t, GetType(ProgIdAttribute)), ProgIdAttribute)
                Dim name As String = If(progIdAttribute Is Nothing, t.FullName, progIdAttribute.Value)
                If t.IsPublic AndAlso Not t.IsAbstract AndAlso String.Equals(name, ProgId, StringComparison.OrdinalIgnoreCase) Then
                    Return Activator.CreateInstance(t)
                End If
            Next
        Next
        Throw New Exception("Cannot create ActiveX component.")
    End Function
End Module
