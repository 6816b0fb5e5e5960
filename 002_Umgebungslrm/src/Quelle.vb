''' <summary>
''' Gemeinsame Basis der Schallquellen (Industrie, Parkplatz, Straße, Schiene, Schall 03-2012):
''' die Werte, die jede Quelle aus ihrem Shape liest, für die Emissionstabelle.
''' </summary>
Public MustInherit Class Quelle
    Public MustOverride ReadOnly Property NR As String
    Public MustOverride ReadOnly Property NAME As String
    Public MustOverride ReadOnly Property GROUP As String
    Public MustOverride ReadOnly Property Lw_Lme_D As Double
    Public MustOverride ReadOnly Property Lw_Lme_E As Double
    Public MustOverride ReadOnly Property Lw_Lme_N As Double
    Public MustOverride ReadOnly Property Picture As String
    Public MustOverride ReadOnly Property UID As String
    Public MustOverride ReadOnly Property STATUS As Double
    Public MustOverride ReadOnly Property MaxZ As Double
    Public MustOverride ReadOnly Property SR As Double
End Class
