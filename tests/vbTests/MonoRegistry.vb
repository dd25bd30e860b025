Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' The programs' registry, kept by Mono in a folder of the tests' own (MONO_REGISTRY_PATH, set
''' once before the first registry access of this process). Tests that use it share the collection
''' "suite", so they run one after another.
''' </summary>
Public Module MonoRegistry
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "vbTests-registry-" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Empties the key Software\Apps\name and gives it the values, closed, so that a program opens it
    ''' as it is on the device.
    ''' </summary>
    Public Sub FreshKey(ByVal name As String, ByVal ParamArray values() As Object)
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Folder)
        Registry.LocalMachine.DeleteSubKeyTree("Software\Apps\" & name, False)
        Dim key As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Apps\" & name)
        For i As Integer = 0 To values.Length - 1 Step 2
            key.SetValue(CStr(values(i)), values(i + 1))
        Next
        key.Close()
    End Sub

    ''' <summary>
    ''' A value of the key Software\Apps\name as the programs left it.
    ''' </summary>
    Public Function Wert(ByVal name As String, ByVal value As String) As Object
        Using key As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Apps\" & name)
            Return key.GetValue(value)
        End Using
    End Function

    ''' <summary>
    ''' Runs a program of the suite the way the device starts it: its Main, from its assembly file
    ''' beside the tests.
    ''' </summary>
    Public Sub RunProgram(ByVal exe As String)
        AppDomain.CurrentDomain.ExecuteAssembly(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exe))
    End Sub
End Module
