' Stand-in for the Windows Installer running an assembly's RunInstaller(True) custom actions, used as
' installutil is: InstallUtil.exe [/u] [/Name=Value ...] assembly. Mono's installutil can't: it
' rejects /Name=Value, leaves Context unset, and Mono's Installer.Install/Uninstall raise no events.
Imports System.Collections
Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.Reflection

Module InstallUtil
    ' Runs in a domain of its own, so (as under the Windows Installer) there is no .NET entry assembly.
    Function Main(ByVal args() As String) As Integer
        Dim d As AppDomain = AppDomain.CreateDomain("install")
        d.SetData("args", args)
        d.DoCallBack(AddressOf Run)
        ' The Windows Installer outlives the requests the custom action starts without waiting.
        Threading.Thread.Sleep(2000)
        ' Unloading the domain saves the registry values the custom action wrote, as Mono does at a domain's end.
        Dim iRc As Integer = d.GetData("rc")
        AppDomain.Unload(d)
        Return iRc
    End Function

    Sub Run()
        Dim bUninstall As Boolean = False, sAssembly As String = Nothing, iRc As Integer = 1
        Dim ctx As New InstallContext()
        For Each a As String In AppDomain.CurrentDomain.GetData("args")
            If a.ToLower() = "/u" OrElse a.ToLower() = "/uninstall" Then
                bUninstall = True
            ElseIf a.StartsWith("/") AndAlso a.Contains("=") Then
                ctx.Parameters(a.Substring(1, a.IndexOf("=") - 1)) = a.Substring(a.IndexOf("=") + 1)
            Else
                sAssembly = a
            End If
        Next
        If sAssembly Is Nothing Then
            Console.Error.WriteLine("Usage: InstallUtil.exe [/u] [/Name=Value ...] assembly")
        Else
            Try
                For Each t As Type In Assembly.LoadFrom(sAssembly).GetExportedTypes()
                    Dim ra As RunInstallerAttribute = Attribute.GetCustomAttribute(t, GetType(RunInstallerAttribute))
                    If Not t.IsSubclassOf(GetType(Installer)) OrElse ra Is Nothing OrElse Not ra.RunInstaller Then Continue For
                    Dim inst As Installer = Activator.CreateInstance(t)
                    inst.Context = ctx
                    Dim state As IDictionary = If(bUninstall, Nothing, New Hashtable())
                    For Each sStep As String In If(bUninstall, "OnBeforeUninstall Uninstall OnAfterUninstall", "OnBeforeInstall Install OnAfterInstall OnCommitting Commit OnCommitted").Split(" "c)
                        Console.WriteLine(t.FullName & ": " & sStep)
                        GetType(Installer).GetMethod(sStep, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(inst, New Object() {state})
                    Next
                Next
                iRc = 0
            Catch ex As Exception
                Console.Error.WriteLine(If(ex.InnerException, ex).ToString())
            End Try
        End If
        AppDomain.CurrentDomain.SetData("rc", iRc)
    End Sub
End Module
