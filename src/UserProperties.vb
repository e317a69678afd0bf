''' <summary>
''' Holds shared string constants, each a dotted name starting with the same prefix, so code
''' elsewhere can refer to these names through one definition instead of repeated literals. They
''' fall into three blocks: appointment and client identifiers with their modification and
''' synchronisation markers, report text with its creation and modification dates, and task fields
''' such as order, operation, business, times, place and billing flags.
''' </summary>
Public Class UserProperties

   ''' <summary>
   ''' The value here contains a space, unlike every other name in this class.
   ''' </summary>
   Public Const cStrEurekaRdv As String = "Eureka.Rendez vous"
   Public Const cStrEurekaRdvCodeRepresentant As String = "Eureka.CodeRepresentant"
   Public Const cStrEurekaRdvCodeAction As String = "Eureka.CodeAction"
   Public Const cStrEurekaNumClient As String = "Eureka.NumClient"
   Public Const cStrEurekaNomClient As String = "Eureka.NomClient"
   Public Const cStrEurekaClientDateModification As String = "Eureka.ClientDateModification"
   Public Const cStrEurekaENTP As String = "Eureka.ENTP"
   Public Const cStrEurekaNACC As String = "Eureka.NACC"
   Public Const cStrEurekaGUID As String = "Eureka.GUID"
   Public Const cStrEurekaEncours As String = "Eureka.Encours"
   Public Const cStrEurekaRdvDateModification As String = "Eureka.RdvDateModification"
   Public Const cStrEurekaRdvSynchronise As String = "Eureka.RdvSynchronise"

   ''' <summary>
   ''' Report names share the CompteRendu stem after the prefix, while the constants use the shorter
   ''' CR abbreviation.
   ''' </summary>
   Public Const cStrEurekaCRTexte As String = "Eureka.CompteRenduTexte"
   Public Const cStrEurekaCRDateCreation As String = "Eureka.CompteRenduDateCreation"
   Public Const cStrEurekaCRDateModification As String = "Eureka.CompteRenduDateModification"

   ''' <summary>
   ''' Task names all carry the Tache stem, and each constant mirrors its value after the prefix.
   ''' </summary>
   Public Const cStrEurekaTacheNumeroOrdre As String = "Eureka.TacheNumeroOrdre"
   Public Const cStrEurekaTacheMatricule As String = "Eureka.TacheMatricule"
   Public Const cStrEurekaTacheDateDebut As String = "Eureka.TacheDateDebut"
   Public Const cStrEurekaTacheNumeroOperation As String = "Eureka.TacheNumeroOperation"
   Public Const cStrEurekaTacheOperation As String = "Eureka.TacheOperation"
   Public Const cStrEurekaTacheNumeroAffaire As String = "Eureka.TacheNumeroAffaire"
   Public Const cStrEurekaTacheAffaire As String = "Eureka.TacheAffaire"
   Public Const cStrEurekaTacheNumeroTache As String = "Eureka.TacheNumeroTache"
   Public Const cStrEurekaTacheTache As String = "Eureka.TacheTache"
   Public Const cStrEurekaTacheClient As String = "Eureka.TacheClient"
   Public Const cStrEurekaTacheHeureDebut As String = "Eureka.TacheHeureDebut"
   Public Const cStrEurekaTacheHeureFin As String = "Eureka.TacheHeureFin"
   Public Const cStrEurekaTacheLieu As String = "Eureka.TacheLieu"
   Public Const cStrEurekaTacheFait As String = "Eureka.TacheFait"
   Public Const cStrEurekaTacheAFacturer As String = "Eureka.TacheAFacturer"
   Public Const cStrEurekaTacheCommentaire As String = "Eureka.TacheCommentaire"


End Class
