''' <summary>
''' Gathers application-wide query results as Shared DataSet and DataTable pairs for tables, labels,
''' images, occupied and neglected tables, checked-in rooms, regular guests, trainee waiters and
''' room assignment. Each pair has the form that clsSQLConnection.CreateDataSet returns through its
''' ByRef arguments. vglbelegteTischeDT is a plain Integer, not a table. All members are Nothing or
''' zero until assigned.
''' </summary>
Public Class clsPsqlData

    Public Shared dsButtonsAuslesen As DataSet
    Public Shared dtButtonsAuslesen As DataTable

    Public Shared dsRaumAuslesen As DataSet
    Public Shared dtRaumAuslesen As DataTable

    'Tischplan
    Public Shared TischzusammenDS As DataSet
    Public Shared TischzusammenDT As DataTable

    Public Shared LabelDS As DataSet
    Public Shared LabelDT As DataTable

    Public Shared bmpDS As DataSet
    Public Shared bmpDT As DataTable

    Public Shared belegteTischeDS As DataSet
    Public Shared belegteTischeDT As DataTable

    Public Shared vglbelegteTischeDT As Integer

    Public Shared belegteTischeTeilDS As DataSet
    Public Shared belegteTischeTeilDT As DataTable

    Public Shared TischevernachlaessigtDS As DataSet
    Public Shared TischevernachlaessigtDT As DataTable

    'Hotel
    Public Shared eingecheckteZimmerDS As DataSet
    Public Shared eingecheckteZimmerDT As DataTable

	Public Shared StammgaesteDS As DataSet
	Public Shared StammgaesteDT As DataTable

	Public Shared UebungskellnerDS As DataSet
	Public Shared UebungskellnerDT As DataTable

	Public Shared ZimmerzuordnungDS As DataSet
	Public Shared ZimmerzuordnungDT As DataTable

End Class
