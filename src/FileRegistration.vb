' Adds or removes the Office smart tag registry entries for this assembly under the current user's
' Smart Tag key. RegSmartTag walks every exported class and hands each class implementing
' ISmartTagAction or ISmartTagRecognizer to HandleReg along with the matching Actions or
' Recognizers key. HandleReg names the entry after the class GUID and stores the assembly and type
' names. Progress and failures go to the console. The module flag fReg lets only the first call in
' a process do any work.
Imports System
Imports System.Reflection
Imports Microsoft.Win32
Imports SmartTagLib

Module FileRegistration

	''' <summary>
	''' This is set after the first full pass, whatever its direction, so every later call in the
	''' same process returns at once.
	''' </summary>
	Dim fReg As Boolean = False

	Public Sub RegSmartTag(ByVal RegKey As String, ByVal Register As Boolean)

		If fReg = True Then
			Return
		End If

		OutputMsg("*****  Beginning SmartTag Registration *****")
		OutputMsg(vbTab & "Register=" & Register.ToString)
		OutputMsg("")

		Dim smartTagRecognizers As RegistryKey
		Dim smartTagActions As RegistryKey
		Dim smartTagKeys As RegistryKey

		' The keys are opened writable because HandleReg creates and deletes subkeys under Actions
		' and Recognizers.
		smartTagKeys = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\Common\Smart Tag", True)
		smartTagActions = smartTagKeys.OpenSubKey("Actions", True)
		smartTagRecognizers = smartTagKeys.OpenSubKey("Recognizers", True)

		Dim thisAssembly As [Assembly]
		Dim exportedTypes() As Type
		Dim clazz As Type
		Dim interfaces() As Type
		Dim iface As Type

		thisAssembly = [Assembly].GetExecutingAssembly()
		exportedTypes = thisAssembly.GetExportedTypes()

		' Interfaces are matched by simple name, so a class implementing both interfaces would be
		' entered under both keys.
		For Each clazz In exportedTypes

			If clazz.IsClass Then
				interfaces = clazz.GetInterfaces()
				For Each iface In interfaces

					Select Case iface.Name
						Case "ISmartTagAction"
							HandleReg(clazz, smartTagActions, Register)
						Case "ISmartTagRecognizer"
							HandleReg(clazz, smartTagRecognizers, Register)
					End Select

				Next iface   'GetInterfaces
			End If 'IsClass

		Next clazz      'GetExportedTypes

		' The keys are released only after every class has been handled, because HandleReg writes
		' through them.
		exportedTypes = Nothing
		thisAssembly = Nothing

		smartTagActions.Close()
		smartTagActions = Nothing
		smartTagRecognizers.Close()
		smartTagRecognizers = Nothing
		smartTagKeys.Close()
		smartTagKeys = Nothing

		' This is reached only when the key opening and the loop complete without an exception
		' escaping.
		fReg = True

		OutputMsg("")
		OutputMsg("*****  Completed SmartTag Registration *****")
		OutputMsg("")

	End Sub

	'レジストリの更新を行う
	Private Sub HandleReg(ByVal sysType As Type, ByVal RegKey As RegistryKey, ByVal Register As Boolean)

		Dim guidAttType As Type
		Dim guidAttribute As System.Runtime.InteropServices.GuidAttribute
		Dim smartTagClass As String

		guidAttType = GetType(System.Runtime.InteropServices.GuidAttribute)

		'GUID Attributeが定義されているか調べる
		If Attribute.IsDefined(sysType, guidAttType) = True Then
			guidAttribute = CType(Attribute.GetCustomAttribute(sysType, guidAttType), System.Runtime.InteropServices.GuidAttribute)

			' GuidAttribute.Value has no braces, so they are added. For example, Action's entry
			' becomes {E0B2376A-CC1D-4c50-9B8D-22015D0B2977}.
			smartTagClass = "{" + guidAttribute.Value + "}"

			If Register = True Then

				'レジストリの追加
				Try
					Dim smartTagInfo As RegistryKey

					' CreateSubKey opens the key when it already exists, so registering again
					' overwrites both values.
					smartTagInfo = RegKey.CreateSubKey(smartTagClass)

					' The full assembly name and the type name are what let Office locate and load
					' the managed class.
					smartTagInfo.SetValue("Assembly", sysType.Assembly.FullName)
					smartTagInfo.SetValue("Type", sysType.FullName)
					smartTagInfo.Close()

					OutputMsg(sysType.Name + " registered with SmartTags successfully")

				Catch
					' A failure is logged and the loop in RegSmartTag goes on with the next class.
					OutputMsg("Failed to register " + sysType.Name + " with SmartTags")
					OutputMsg(Err.GetType().Name + ":" + Err.Description())
				End Try
			Else
				'Unregister Key
				Try
					' Passing False makes a missing key a no-op instead of an exception.
					RegKey.DeleteSubKey(smartTagClass, False)
					OutputMsg(sysType.Name + " unregistered with SmartTags successfully")
				Catch
					OutputMsg("Failed to unregister " + sysType.Name + " with SmartTags")
					OutputMsg(Err.GetType().Name + ":" + Err.Description())
				End Try
			End If

		Else
			' A class without a Guid attribute has no key name, so it is only reported.
			OutputMsg("Could not register " + sysType.Name + " as SmartTag")
			OutputMsg("GUID Attribute not found on class")
		End If

	End Sub

	Private Sub OutputMsg(ByVal Msg As String)
		Console.WriteLine(Msg)
	End Sub


End Module
