''' <summary>
''' Shared folder names used by the add-in: contacts and appointments share one name, and the others
''' name task folders and a folder for saved mail.
''' </summary>
Public Class OlFolders
    Public Shared ReadOnly ContactFolder As String = "Eurêka"
    Public Shared ReadOnly AppointmentFolder As String = "Eurêka"
    Public Shared ReadOnly TachesFolder As String = "Eurêka.Planning"
    Public Shared ReadOnly TachesTeletravailFolder As String = "Eurêka.Télétravail"
    Public Shared ReadOnly SavedEmailFolder As String = "Sauvegardés dans Eurêka"
End Class
