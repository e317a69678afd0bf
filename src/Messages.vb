''' <summary>
''' Holds the French user-facing texts as shared read-only strings, set once when the type is
''' initialized. They cover the application and message-box titles, plus connection, synchronization
''' and email save or move errors and results. txtMsgLogErrorPart1 and txtMsgLogErrorPart2 are meant
''' to surround a date. DialogErrors joins them around a log's Date to build each row's sentence.
''' </summary>
Public Class Messages
    Public Shared ReadOnly txtApplicationName As String = "Eurêka Solutions - Add-In Outlook"
    Public Shared ReadOnly txtErrUrl As String = "Url du serveur invalide."
    Public Shared ReadOnly txtErrConnection As String = "Erreur de connexion, merci de vérifier les paramètres de connexion."
    Public Shared ReadOnly txtErrSynch As String = "Le service de synchronisation n'a pu être démarré."

    Public Shared ReadOnly txtMsgConnectionSucceded As String = "Connexion réussie."
    Public Shared ReadOnly txtMsgConnectionFailed As String = "Connexion échouée."
    Public Shared ReadOnly txtMsgSynchFailed As String = "Synchronisation échouée."
    Public Shared ReadOnly txtMsgSynchSucceded As String = "Synchronisation effectuée."
    Public Shared ReadOnly txtMsgLogErrorPart1 As String = "le rendez-vous du "
    Public Shared ReadOnly txtMsgLogErrorPart2 As String = " est incomplet."

    Public Shared ReadOnly txtMsgBoxConnectionTitle As String = "Synchronisation Eurêka ERP"
    Public Shared ReadOnly txtErrEngistrerEmail As String = "Erreur lors de l'enregistrement du courriel."
    Public Shared ReadOnly txtErrDeplacementEmail As String = "Erreur lors du déplacement du courriel."

End Class
