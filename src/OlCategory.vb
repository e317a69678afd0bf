''' <summary>
''' The Outlook category given to the add-in's appointments.
''' </summary>
Public Class OlCategory
    Public Shared ReadOnly AppointmentCategory As String = "Eurêka"
End Class
