''' <summary>
''' Holds the data for one dongle: a serial number, fifteen integer value slots, two free-text
''' strings, a lost/broken flag and a query mode. The slots live in one shared array that is
''' reachable two ways: through the default indexed property, which checks bounds, and through the
''' fifteen named properties Val01 to Val15, which read and write fixed positions. Because both
''' paths use the same array, a write through one is seen through the other. The ComponentModel
''' attributes shape how a property grid shows the named values and the serial number.
''' </summary>
Public Class Dongle
    ''' <summary>
    ''' Backing store for SerienNr; an Integer field, so it starts at 0 until assigned.
    ''' </summary>
    Private _serienNr As Integer 

    ''' <summary>
    ''' VB sizes arrays by upper bound, so (14) gives fifteen elements, indices 0 to 14, one for
    ''' each of Val01 to Val15; all start at 0.
    ''' </summary>
    Private _val(14) As Integer
    Public Kommentar As String
    Public LieferDatum As String

    ''' <summary>
    ''' Default property, so callers can write d(3) instead of d.Values(3); for example d(3) reads
    ''' the same slot as Val04.
    ''' </summary>
    Default Public Property Values(ByVal index As Integer) As Integer
        Get
            ' Length - 1 is 14, so any index up to 14 reaches the array; for example index 15
            ' skips it and reads 0.
            If index <= _val.Length - 1 Then
                Return _val(index)
            Else
                ' An index past the last slot gives 0 instead of an exception, so callers cannot
                ' tell an unused slot from an out-of-range index.
                Return 0
            End If
        End Get
        Set(ByVal value As Integer)
            ' The same upper bound guards the setter; for example d(20) = 5 changes nothing and
            ' raises no error.
            If index <= _val.Length - 1 Then
                _val(index) = value
            End If
        End Set
    End Property

#Region "Dongle Data Values"

    ''' <summary>
    ''' These attributes place the property under "Dongle Data" in a property grid and leave it
    ''' editable there; the same block repeats for each ValNN.
    ''' </summary>
    <System.ComponentModel.Category("Dongle Data"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Wert Variable 01")> _
    Public Property Val01() As Integer
        Get
            ' The names count from 1 while the array counts from 0, so Val01 maps to _val(0), and
            ' in general ValNN maps to _val(NN - 1).
            Return _val(0)
        End Get
        Set(ByVal value As Integer)
            _val(0) = value
        End Set
    End Property
#End Region

#Region "Dongle Data Values"

    <System.ComponentModel.Category("Dongle Data"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Wert Variable 02")> _
    Public Property Val02() As Integer
        Get
            ' Val02 shares slot 1 with the indexer, so d(1) and d.Val02 always return the same
            ' number.
            Return _val(1)
        End Get
        Set(ByVal value As Integer)
            _val(1) = value
        End Set
    End Property
#End Region

#Region "Dongle Data Values"

    <System.ComponentModel.Category("Dongle Data"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Wert Variable 03")> _
    Public Property Val03() As Integer
        Get
            Return _val(2)
        End Get
        Set(ByVal value As Integer)
            _val(2) = value
        End Set
    End Property
#End Region

#Region "Dongle Data Values"

    <System.ComponentModel.Category("Dongle Data"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Wert Variable 04")> _
    Public Property Val04() As Integer
        Get
            Return _val(3)
        End Get
        Set(ByVal value As Integer)
            _val(3) = value
        End Set
    End Property
#End Region

#Region "Dongle Data Values"

    <System.ComponentModel.Category("Dongle Data"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Wert Variable 05")> _
    Public Property Val05() As Integer
        Get
            Return _val(4)
        End Get
        Set(ByVal value As Integer)
            _val(4) = value
        End Set
    End Property
#End Region

#Region "Dongle Data Values"

    <System.ComponentModel.Category("Dongle Data"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Wert Variable 06")> _
    Public Property Val06() As Integer
        Get
            ' Val06 is slot 5; unlike the indexer, the named properties index the array directly
            ' with a fixed in-range constant, so they need no bounds check.
            Return _val(5)
        End Get
        Set(ByVal value As Integer)
            _val(5) = value
        End Set
    End Property
#End Region

#Region "Dongle Data Values"

    <System.ComponentModel.Category("Dongle Data"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Wert Variable 07")> _
    Public Property Val07() As Integer
        Get
            Return _val(6)
        End Get
        Set(ByVal value As Integer)
            _val(6) = value
        End Set
    End Property
#End Region

#Region "Dongle Data Values"

    <System.ComponentModel.Category("Dongle Data"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Wert Variable 08")> _
    Public Property Val08() As Integer
        Get
            Return _val(7)
        End Get
        Set(ByVal value As Integer)
            _val(7) = value
        End Set
    End Property
#End Region

#Region "Dongle Data Values"

    <System.ComponentModel.Category("Dongle Data"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Wert Variable 09")> _
    Public Property Val09() As Integer
        Get
            Return _val(8)
        End Get
        Set(ByVal value As Integer)
            _val(8) = value
        End Set
    End Property
#End Region

#Region "Dongle Data Values"

    <System.ComponentModel.Category("Dongle Data"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(False), _
    System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Wert Variable 10")> _
    Public Property Val10() As Integer
        Get
            ' Val10 maps to index 9; a two-digit name still subtracts one, so Val10 is not slot
            ' 10.
            Return _val(9)
        End Get
        Set(ByVal value As Integer)
            _val(9) = value
        End Set
    End Property
#End Region

#Region "Dongle Data Values"

    <System.ComponentModel.Category("Dongle Data"), _
   System.ComponentModel.Browsable(True), _
   System.ComponentModel.Bindable(False), _
   System.ComponentModel.ReadOnly(False), _
   System.ComponentModel.DesignOnly(False), _
   System.ComponentModel.DefaultValue(""), _
   System.ComponentModel.Description("Wert Variable 11")> _
    Public Property Val11() As Integer
        Get
            Return _val(10)
        End Get
        Set(ByVal value As Integer)
            _val(10) = value
        End Set
    End Property
#End Region

#Region "Dongle Data Values"

    <System.ComponentModel.Category("Dongle Data"), _
   System.ComponentModel.Browsable(True), _
   System.ComponentModel.Bindable(False), _
   System.ComponentModel.ReadOnly(False), _
   System.ComponentModel.DesignOnly(False), _
   System.ComponentModel.DefaultValue(""), _
   System.ComponentModel.Description("Wert Variable 12")> _
    Public Property Val12() As Integer
        Get
            Return _val(11)
        End Get
        Set(ByVal value As Integer)
            _val(11) = value
        End Set
    End Property
#End Region

#Region "Dongle Data Values"

    <System.ComponentModel.Category("Dongle Data"), _
   System.ComponentModel.Browsable(True), _
   System.ComponentModel.Bindable(False), _
   System.ComponentModel.ReadOnly(False), _
   System.ComponentModel.DesignOnly(False), _
   System.ComponentModel.DefaultValue(""), _
   System.ComponentModel.Description("Wert Variable 13")> _
    Public Property Val13() As Integer
        Get
            Return _val(12)
        End Get
        Set(ByVal value As Integer)
            _val(12) = value
        End Set
    End Property
#End Region

#Region "Dongle Data Values"

    <System.ComponentModel.Category("Dongle Data"), _
  System.ComponentModel.Browsable(True), _
  System.ComponentModel.Bindable(False), _
  System.ComponentModel.ReadOnly(False), _
  System.ComponentModel.DesignOnly(False), _
  System.ComponentModel.DefaultValue(""), _
  System.ComponentModel.Description("Wert Variable 14")> _
   Public Property Val14() As Integer
        Get
            Return _val(13)
        End Get
        Set(ByVal value As Integer)
            _val(13) = value
        End Set
    End Property
#End Region

#Region "Dongle Data Values"

    <System.ComponentModel.Category("Dongle Data"), _
      System.ComponentModel.Browsable(True), _
      System.ComponentModel.Bindable(False), _
      System.ComponentModel.ReadOnly(False), _
      System.ComponentModel.DesignOnly(False), _
      System.ComponentModel.DefaultValue(""), _
      System.ComponentModel.Description("Wert Variable 15")> _
       Public Property Val15() As Integer
        Get
            ' Val15 uses the last index, 14; adding a sixteenth value would need both a larger
            ' array bound and a new property, and the indexer would then follow Length on its own.
            Return _val(14)
        End Get
        Set(ByVal value As Integer)
            _val(14) = value
        End Set
    End Property
#End Region


#Region "Private Fields Reference Values"

    ''' <summary>
    ''' ReadOnly(True) only blocks editing in a property grid; code can still assign through the
    ''' setter, and the value shows under "Application" rather than with the data values.
    ''' </summary>
    <System.ComponentModel.Category("Application"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Bindable(False), _
    System.ComponentModel.ReadOnly(True), _
    System.ComponentModel.DesignOnly(False), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Seriennummer")> _
    Public Property SerienNr() As Integer
        Get
            ' Returns the stored integer as is, with no check or change on the way in or out.
            Return _serienNr
        End Get
        Set(ByVal value As Integer)
            _serienNr = value
        End Set
    End Property
#End Region


  

    

    ''' <summary>
    ''' A public field rather than a property, so it carries no attributes and is left out of the
    ''' property-grid categories above; it starts as False.
    ''' </summary>
    Public DongleKaputt_Verloren As Boolean
    ''' <summary>
    ''' An enum field starts at its zero member, so a new Dongle has ModulAbfrageArt =
    ''' Variante.DongleSNR until it is set.
    ''' </summary>
    Public ModulAbfrageArt As Variante

    ''' <summary>
    ''' The three members have explicit values 0, 1 and 2, so a stored or cast integer maps to a
    ''' fixed member; for example 2 becomes KeinDongle, and the mapping holds even if the members
    ''' are reordered.
    ''' </summary>
    Public Enum Variante
        DongleSNR = 0
        Dongel_beliebige_SNR = 1
        KeinDongle = 2
    End Enum

End Class
