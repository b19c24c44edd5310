' Keeps named settings under one subkey of HKEY_LOCAL_MACHINE, given by the shared
' REGISTRY_LOCATION. Readers create the subkey when it is missing, and open or read errors become
' a False result or a fallback.
Option Explicit On
Option Strict On
Imports Microsoft.Win32

Public Class RegistryHandler

	Public Shared REGISTRY_LOCATION As String = "SOFTWARE\\LorroTro\\BTRFTS\\"

    Public Shared Sub Reset()
		Try
			' Any error is ignored, such as a missing subkey or one that still has child subkeys.
			Registry.LocalMachine.DeleteSubKey(REGISTRY_LOCATION)
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' If the subkey is missing, KeyValue keeps whatever non-empty value the caller passed, and no
	''' default is written.
	''' </summary>
	Public Shared Sub GetKeyOrCreateIfNotThere(KeyName As String, DefaultValue As Object, ByRef KeyValue As String)
		Dim key As RegistryKey
		Try
			key = Registry.LocalMachine.OpenSubKey(REGISTRY_LOCATION)
			If Not key Is Nothing Then
				KeyValue = CStr(key.GetValue(KeyName))
			End If
		Catch ex As Exception

		End Try
		' Errors in this write-back are not caught.
		If String.IsNullOrEmpty(KeyValue) Then
			key = Registry.LocalMachine.CreateSubKey(REGISTRY_LOCATION)
			key.SetValue(KeyName, DefaultValue)
			KeyValue = CStr(DefaultValue)
		End If

	End Sub

	Public Shared Function CreateKey(KeyName As String, KeyValue As Object) As Boolean
		Dim key As RegistryKey
		Try
			key = Registry.LocalMachine.CreateSubKey(REGISTRY_LOCATION)
			key.SetValue(KeyName, KeyValue)
			Return True
		Catch ex As Exception

			Return False
		End Try
	End Function

	Public Shared Function GetKey(KeyName As String, DefaultValue As Object, ByRef KeyValue As _
  Object) As Boolean
		Dim key As RegistryKey
		Try
			key = Registry.LocalMachine.OpenSubKey(REGISTRY_LOCATION)
			If key Is Nothing Then
				key = Registry.LocalMachine.CreateSubKey(REGISTRY_LOCATION)
			End If
			KeyValue = key.GetValue(KeyName, DefaultValue)
			Return True
		Catch ex As Exception

			Return False
		End Try
	End Function

	Public Shared Function SetKey(KeyName As String, KeyValue As Object) As Boolean
		Dim key As RegistryKey = Nothing
		Try
			' A missing subkey yields Nothing here, so SetValue throws and the Catch creates the
			' subkey and writes there.
			key = Registry.LocalMachine.OpenSubKey(REGISTRY_LOCATION, True)
			key.SetValue(KeyName, KeyValue)
		Catch ex As Exception
			key = Registry.LocalMachine.CreateSubKey(REGISTRY_LOCATION)
			key.SetValue(KeyName, KeyValue)
		End Try
		Return True
	End Function
End Class
