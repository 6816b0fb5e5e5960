''' <summary>
''' DataSet of the single point results: table Ergebnisse, one row per source and receiver, its
''' columns in the order of EinzelPunktErg.AddSource (the fields of EP_Erg).
''' </summary>
Public Class DataSet2
    Inherits DataSet

    Public ReadOnly Property Ergebnisse As DataTable
        Get
            Return Me.Tables("Ergebnisse")
        End Get
    End Property

    Public Sub New()
        MyBase.New("DataSet2")
        Dim tab As DataTable = Me.Tables.Add("Ergebnisse")
        Dim id As DataColumn = tab.Columns.Add("ID", GetType(Integer))
        id.AutoIncrement = True
        For Each name As String In {"LayerName", "IPName", "SourceNr", "SourceName", "Group"}
            tab.Columns.Add(name, GetType(String))
        Next
        For Each name As String In {"Ld", "Le", "Ln", "Lde", "Lden", "D0", "ET_D", "ET_E", "ET_N", "SR", "KT_KI", "CmetDay",
                                    "CmetEvening", "CmetNight", "dp", "DI", "Abar", "Adiv", "Aatm", "Agr", "Refl_D", "Refl",
                                    "LwDay", "LwEvening", "LwNight"}
            tab.Columns.Add(name, GetType(Double))
        Next
        tab.Columns.Add("ShpUID", GetType(Integer))
        tab.Columns.Add("UID", GetType(String))
        For Each name As String In {"STATUS", "I63", "I125", "I250", "I500", "I1000", "I2000", "I4000", "I8000"}
            tab.Columns.Add(name, GetType(Double))
        Next
    End Sub
End Class
