' Checks that the method calling CheckCallerAssemblies and that method's own caller come from
' assemblies signed with the same public key, and throws SecurityException when they do not.
' CheckCallerAssemblies reads the two stack frames above itself. CompareAssemblies skips the check
' when both full names match or when either simple name is in a list looked up from
' StringProvider. GetPublicKeyString turns each key into a lowercase string for comparison.
Imports System.Reflection
Imports System.Text
Imports System.Security
Imports System.Globalization

Namespace Integrity
	Friend NotInheritable Class AssemblyIntegrityGuard
		Private Sub New()
		End Sub
		Public Shared Sub CheckCallerAssemblies()
			' Frame 1 is the method that called CheckCallerAssemblies and frame 2 is its caller,
			' so adding a wrapper between them shifts the frames and compares different
			' assemblies.
			Dim innerAssembly As Assembly = New StackFrame(1).[GetMethod]().Module.Assembly
			Dim outerAssembly As Assembly = New StackFrame(2).[GetMethod]().Module.Assembly
			CompareAssemblies(innerAssembly, outerAssembly)
		End Sub
		Private Shared Sub CompareAssemblies(inAssembly As Assembly, outAssembly As Assembly)
			Dim excludedAssemblyNames As New List(Of String)()
			excludedAssemblyNames.Add(StringProvider.StringLookup.GetString(5788))
			excludedAssemblyNames.Add(StringProvider.StringLookup.GetString(5808))
			Dim inAsmName As AssemblyName = inAssembly.GetName()
			Dim outAsmName As AssemblyName = outAssembly.GetName()
			If outAsmName.FullName <> inAsmName.FullName Then
				If Not excludedAssemblyNames.Contains(inAsmName.Name) Then
					If Not excludedAssemblyNames.Contains(outAsmName.Name) Then
						Dim outKey As String = GetPublicKeyString(outAsmName)
						Dim inKey As String = GetPublicKeyString(inAsmName)
						If outKey <> inKey Then
							Throw New SecurityException(StringProvider.StringLookup.GetString(5850) & outAsmName.Name & StringProvider.StringLookup.GetString(6046) & inAsmName.Name)
						End If
					End If
				End If
			End If
		End Sub
		Private Shared Function GetObjectAssembly(instance As Object) As Assembly
			Return instance.[GetType]().Assembly
		End Function
		Private Shared Function GetPublicKeyString(assemblyName As AssemblyName) As String
			Dim key As Byte() = assemblyName.[GetPublicKey]()
			' An assembly without a public key fails the check outright, even when the other
			' assembly has no key either.
			If key.Length = 0 Then
				Throw New SecurityException(assemblyName.Name & StringProvider.StringLookup.GetString(6066))
			End If
			Dim sb As New StringBuilder(key.Length * 2)
			For Each keyByte As Byte In key
				sb.Append(keyByte.ToString(StringProvider.StringLookup.GetString(6110), CultureInfo.InvariantCulture))
			Next
			Return sb.ToString().ToLowerInvariant()
		End Function
		Private Shared Function FindCallingAssembly(target As Assembly) As Assembly
			Dim st As New StackTrace(0)
			Dim i As Integer = 0
			Dim caller As Assembly = st.GetFrame(i).[GetMethod]().Module.Assembly
			While caller.FullName <> target.FullName
				i += 1
				caller = st.GetFrame(i).[GetMethod]().Module.Assembly
			End While
			While target.FullName = caller.FullName
				i += 1
				caller = st.GetFrame(i).[GetMethod]().Module.Assembly
			End While
			Return caller
		End Function
	End Class
End Namespace
