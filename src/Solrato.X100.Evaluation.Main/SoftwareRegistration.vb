Imports Microsoft.Win32

''' <summary>
''' Reads the setup program registration data from the registry
''' </summary>
Public Class SoftwareRegistration
	''' <summary>
	''' Keep default value
	''' </summary>
	Private _organisation As String = "#NA"

	''' <summary>
	''' Keep default value
	''' </summary>
	Private _department As String = "#NA"

	''' <summary>
	''' Keep default value
	''' </summary>
	Private _serialNumber As String = "#NA"

	''' <summary>
	''' Key under HKEY_LOCAL_MACHINE named after the application's full name.
	''' </summary>
	Private ReadOnly _registrationRegistryKeyName As String = "Software\Solrato\" + X100EvalGlobal.APPLICATION_FULLNAME

	''' <summary>
	''' Read the registration from registry
	''' </summary>
	Public Sub New()
		' OpenSubKey opens read-only and returns Nothing when the key is absent; all three
		' values then stay "#NA".
		Dim registrationRegistryKey As RegistryKey = Registry.LocalMachine.OpenSubKey(_registrationRegistryKeyName)
		Try
			If registrationRegistryKey IsNot Nothing Then
				' A missing value keeps the "#NA" default passed to GetValue.
				_organisation = registrationRegistryKey.GetValue("Organisation", _organisation).ToString
				_department = registrationRegistryKey.GetValue("Department", _department).ToString
				_serialNumber = registrationRegistryKey.GetValue("SerialNo", _serialNumber).ToString
			End If
		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(X100EvalGlobal.MainForm, ex)
		Finally
			' Closing in Finally releases the key handle even when reading throws.
			If registrationRegistryKey IsNot Nothing Then registrationRegistryKey.Close()
		End Try
	End Sub

	Public ReadOnly Property Organisation() As String
		Get
			Return _organisation
		End Get
	End Property

	Public ReadOnly Property Department() As String
		Get
			Return _department
		End Get
	End Property

	Public ReadOnly Property SerialNumber() As String
		Get
			Return _serialNumber
		End Get
	End Property
End Class
