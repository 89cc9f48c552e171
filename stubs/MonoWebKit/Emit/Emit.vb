' Build-time tool of the stand-in rendering engine for Mono's WebBrowser: writes mono-webkit.dll, whose
' Mono.WebKit.WebBrowser inherits MonoWebKit.Engine and implements Mono.WebBrowser.IWebBrowser by
' forwarding each member to the base's member of the same name (VB can't declare its CreateNewWindow
' event); members the base lacks do nothing. Usage: mono Emit.exe <folder of MonoWebKitEngine.dll>
Imports System.Reflection
Imports System.Reflection.Emit

Module EmitTool
	Function Main(args As String()) As Integer
		Dim dir = IO.Path.GetFullPath(args(0))
		Dim engine = Assembly.LoadFrom(IO.Path.Combine(dir, "MonoWebKitEngine.dll")).GetType("MonoWebKit.Engine", True)
		Dim iface = GetType(Mono.WebBrowser.IWebBrowser)
		Dim ab = AppDomain.CurrentDomain.DefineDynamicAssembly(New AssemblyName("mono-webkit"), AssemblyBuilderAccess.Save, dir)
		Dim tb = ab.DefineDynamicModule("mono-webkit", "mono-webkit.dll").DefineType("Mono.WebKit.WebBrowser", TypeAttributes.Public, engine, {iface})
		tb.DefineDefaultConstructor(MethodAttributes.Public)
		For Each m In iface.GetMethods()
			Dim ps = m.GetParameters().Select(Function(p) p.ParameterType).ToArray()
			Dim mb = tb.DefineMethod(iface.FullName & "." & m.Name, MethodAttributes.Private Or MethodAttributes.Virtual Or MethodAttributes.Final Or MethodAttributes.HideBySig Or MethodAttributes.NewSlot, m.ReturnType, ps)
			Dim il = mb.GetILGenerator(), target = engine.GetMethod(m.Name, ps)
			If target IsNot Nothing Then
				For i = 0 To ps.Length
					il.Emit(OpCodes.Ldarg, CShort(i))
				Next
				il.Emit(OpCodes.Call, target)
			ElseIf m.ReturnType IsNot GetType(Void) Then
				Console.Error.WriteLine("Emit: MonoWebKit.Engine lacks " & m.Name)
				Return 1
			End If
			il.Emit(OpCodes.Ret)
			tb.DefineMethodOverride(mb, m)
		Next
		tb.CreateType()
		ab.Save("mono-webkit.dll")
		Return 0
	End Function
End Module
