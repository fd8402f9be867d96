Imports System.Xml.Serialization

''' <summary>
''' Planification d'une tâche : active ou non, intervalle, plage horaire, jours autorisés et date de
''' dernière exécution. clsPlanifTools la stocke en XML dans les paramètres.
''' </summary>
Public Class ExecutionProperties

    Public Enum enUnite
        Minute
        Heure
        Jour
    End Enum

    Public Shared ReadOnly NomsJours() As String = {"lun", "mar", "mer", "jeu", "ven", "sam", "dim"}
    Private Shared ReadOnly Serialiseur As New XmlSerializer(GetType(ExecutionProperties))

    ' Une planification jamais réglée n'est pas active : rien ne s'exécute sans réglage.
    Public Actif As Boolean = False
    Public Intervalle As Integer = 1
    Public Unite As enUnite = enUnite.Jour
    ' Seule l'heure de HeureDebut et HeureFin compte
    Public HeureDebut As Date = #12:00:00 AM#
    Public HeureFin As Date = #11:59:59 PM#
    ' Lundi … dimanche
    Public Jours() As Boolean = {True, True, True, True, True, True, True}
    Public LastExecution As Date = Nothing

    ''' <summary>
    ''' Vrai si la tâche est active, si pMaintenant (Now par défaut) tombe un jour autorisé dans la
    ''' plage horaire, et si l'intervalle est écoulé depuis LastExecution (en jours : la date change).
    ''' </summary>
    Public Function isExecutable(Optional pMaintenant As Date = Nothing) As Boolean
        Dim n As Date = If(pMaintenant = Date.MinValue, Now, pMaintenant)
        If Not Actif OrElse Intervalle < 1 Then Return False
        Dim iJour As Integer = (CInt(n.DayOfWeek) + 6) Mod 7
        If Jours IsNot Nothing AndAlso iJour < Jours.Length AndAlso Not Jours(iJour) Then Return False
        If n.TimeOfDay < HeureDebut.TimeOfDay OrElse n.TimeOfDay > HeureFin.TimeOfDay Then Return False
        Select Case Unite
            Case enUnite.Minute : Return n >= LastExecution.AddMinutes(Intervalle)
            Case enUnite.Heure : Return n >= LastExecution.AddHours(Intervalle)
            Case Else : Return n.Date >= LastExecution.Date.AddDays(Intervalle)
        End Select
    End Function

    Public Function ToXML() As String
        Using sw As New IO.StringWriter
            Serialiseur.Serialize(sw, Me)
            Return sw.ToString
        End Using
    End Function

    ''' <summary>Relit un ToXML ; un XML illisible donne une planification inactive.</summary>
    Public Shared Function FromXML(pXML As String) As ExecutionProperties
        Try
            Using sr As New IO.StringReader(pXML)
                Return CType(Serialiseur.Deserialize(sr), ExecutionProperties)
            End Using
        Catch ex As Exception
            Trace.WriteLine("ExecutionProperties.FromXML : " & ex.Message)
            Return New ExecutionProperties
        End Try
    End Function

    Public Overrides Function ToString() As String
        If Not Actif Then Return "Planification inactive"
        Dim sJours As String = ""
        For i As Integer = 0 To 6
            If Jours Is Nothing OrElse i >= Jours.Length OrElse Jours(i) Then sJours &= " " & NomsJours(i)
        Next
        Return "Toutes les " & Intervalle & " " & {"minute(s)", "heure(s)", "jour(s)"}(Unite) & ", de " & HeureDebut.ToString("HH:mm") & " à " & HeureFin.ToString("HH:mm") & ", les" & sJours &
            If(LastExecution = Date.MinValue, "", " (dernière exécution : " & LastExecution.ToString("dd/MM/yyyy HH:mm") & ")")
    End Function
End Class
