Imports System.Configuration

''' <summary>
''' Reads and writes the appSettings of the program's own .config file. Each call opens the file
''' again, so a value written is read back at once and at the next start.
''' </summary>
Public Class Config

    '-----------------------
    'Funzione:  Legge un valore dalle appSettings
    'Parametri: 1) key chiave da leggere
    'Ritorna:   il valore, Nothing se la chiave non esiste
    '-----------------------
    Public Shared Function GetValueAppSetting(ByVal key As String) As String
        Dim setting As KeyValueConfigurationElement = OpenConfig().AppSettings.Settings(key)

        Return If(setting Is Nothing, Nothing, setting.Value)
    End Function

    '-----------------------
    'Funzione:  Scrive un valore nelle appSettings e salva il file
    'Parametri: 1) key chiave da scrivere
    '           2) value valore da salvare
    '-----------------------
    Public Shared Sub SetValueAppSetting(ByVal key As String, ByVal value As String)
        Dim configuration As System.Configuration.Configuration = OpenConfig()

        If configuration.AppSettings.Settings(key) Is Nothing Then
            configuration.AppSettings.Settings.Add(key, value)
        Else
            configuration.AppSettings.Settings(key).Value = value
        End If

        configuration.Save(ConfigurationSaveMode.Modified)
    End Sub

    Private Shared Function OpenConfig() As System.Configuration.Configuration
        Return ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
    End Function

End Class
