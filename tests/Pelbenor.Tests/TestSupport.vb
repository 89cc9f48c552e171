Imports System.Reflection

' The tests share the program's singletons and Mono's registry, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module TestSupport
    ''' <summary>
    ''' Forgets a singleton, so the next Instance starts afresh (from the registry).
    ''' </summary>
    Sub ResetSingleton(ByVal t As Type)
        t.GetField("_Instance", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Empties the program's registry key and forgets the singletons that read it.
    ''' </summary>
    Sub FreshRegistry()
        ' The keys stay: Mono's registry keeps handles of deleted keys and fails to save them later.
        Dim key As Microsoft.Win32.RegistryKey = Utils.GetPelbenorRegistry().CreateSubKey("Settings")
        For Each sName As String In key.GetValueNames()
            key.DeleteValue(sName)
        Next
        Utils.GetPelbenorRegistry().DeleteSubKeyTree("Favorites", False)
        ResetSingleton(GetType(Settings))
        ResetSingleton(GetType(FavoritesManager))
        ResetSingleton(GetType(RetrieversManager))
    End Sub

    Function CallPrivate(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        Dim t As Type = If(TypeOf target Is Type, CType(target, Type), target.GetType())
        Dim m As MethodInfo = t.GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static)
        Try
            Return m.Invoke(If(TypeOf target Is Type, Nothing, target), args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function
End Module
