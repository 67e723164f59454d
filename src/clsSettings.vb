''' <summary>
''' Holds window, layout and option values with defaults: MaxResult 50, TopMost, ShowWindow and
''' AutoStart on, HideMode off, and every size and position field at -1; apart from MailAddr and
''' EMail, each property reads and writes its field without checks. MailAddr and EMail share
''' pMailAddr. EMail's getter strips '=' and maps '+' to '.' and '/' to '!'. Its setter pads with
''' '=' to a multiple of four and reverses the mapping. For example, stored "ab+/cQ==" reads as
''' "ab.!cQ", and setting "ab.!cQ" (length 6) pads to "ab.!cQ==" and then stores "ab+/cQ==". The
''' text survives a read followed by a write only if it has no '.' or '!' and no '=' except at the
''' end.
''' </summary>
Public Class clsSettings
    Private pMailAddr As String = ""
    Private pMaxResult As Integer = 50
    Private pHideMode As Boolean = False
    Private pTopMost As Boolean = True
    Private pShowWindow As Boolean = True
    Private pAutoStart As Boolean = True
    Private pWindowX As Integer = -1
    Private pWindowY As Integer = -1
    Private pWidth As Integer = -1
    Private pHeight As Integer = -1
    Private pSrchCol1W As Integer = -1
    Private pSrchCol2W As Integer = -1
    Private pSrchCol3W As Integer = -1
    Private pSrchCol4W As Integer = -1
    Private pMemoCol1W As Integer = -1
    Private pMemoCol2W As Integer = -1
    Private pClassTreeW As Integer = -1
    Private pClassTreeH As Integer = -1
#Region "Property"
    ''' <summary>
    ''' With an empty EncodeName the stored text passes through unchanged; otherwise the stored
    ''' text is the Base64 of the value's bytes in that encoding. EncodeName must not be
    ''' Nothing, since Trim is called on it. As the default property it is read as
    ''' gSettings("") and set as gSettings("Shift_JIS") = value.
    ''' </summary>
    Default Public Property MailAddr(ByVal EncodeName As String) As String
        Get
            If EncodeName.Trim() <> "" Then
                Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(EncodeName)
                Return enc.GetString(Convert.FromBase64String(pMailAddr))
            Else
                Return pMailAddr
            End If
        End Get
        Set(ByVal Value As String)
            If EncodeName.Trim() <> "" Then
                Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(EncodeName)
                pMailAddr = Convert.ToBase64String(enc.GetBytes(Value))
            Else
                pMailAddr = Value
            End If
        End Set
    End Property
    Public Property EMail() As String
        Get
            Return pMailAddr.Replace("=", "").Replace("+", ".").Replace("/", "!")
        End Get
        Set(ByVal Value As String)
            While (Value.Length Mod 4 <> 0)
                Value &= "="
            End While
            pMailAddr = Value.Replace(".", "+").Replace("!", "/")
        End Set
    End Property
    Public Property MaxResult() As Integer
        Get
            Return pMaxResult
        End Get
        Set(ByVal Value As Integer)
            pMaxResult = Value
        End Set
    End Property
    Public Property ShowWindow() As Boolean
        Get
            Return pShowWindow
        End Get
        Set(ByVal Value As Boolean)
            pShowWindow = Value
        End Set
    End Property
    Public Property HideMode() As Boolean
        Get
            Return pHideMode
        End Get
        Set(ByVal Value As Boolean)
            pHideMode = Value
        End Set
    End Property
    Public Property TopMost() As Boolean
        Get
            Return pTopMost
        End Get
        Set(ByVal Value As Boolean)
            pTopMost = Value
        End Set
    End Property
    Public Property AutoStart() As Boolean
        Get
            Return pAutoStart
        End Get
        Set(ByVal Value As Boolean)
            pAutoStart = Value
        End Set
    End Property
    Public Property WindowX() As Integer
        Get
            Return pWindowX
        End Get
        Set(ByVal Value As Integer)
            pWindowX = Value
        End Set
    End Property
    Public Property WindowY() As Integer
        Get
            Return pWindowY
        End Get
        Set(ByVal Value As Integer)
            pWindowY = Value
        End Set
    End Property
    Public Property Width() As Integer
        Get
            Return pWidth
        End Get
        Set(ByVal Value As Integer)
            pWidth = Value
        End Set
    End Property
    Public Property Height() As Integer
        Get
            Return pHeight
        End Get
        Set(ByVal Value As Integer)
            pHeight = Value
        End Set
    End Property
    Public Property SrchCol1Width() As Integer
        Get
            Return pSrchCol1W
        End Get
        Set(ByVal Value As Integer)
            pSrchCol1W = Value
        End Set
    End Property
    Public Property SrchCol2Width() As Integer
        Get
            Return pSrchCol2W
        End Get
        Set(ByVal Value As Integer)
            pSrchCol2W = Value
        End Set
    End Property
    Public Property SrchCol3Width() As Integer
        Get
            Return pSrchCol3W
        End Get
        Set(ByVal Value As Integer)
            pSrchCol3W = Value
        End Set
    End Property
    Public Property SrchCol4Width() As Integer
        Get
            Return pSrchCol4W
        End Get
        Set(ByVal Value As Integer)
            pSrchCol4W = Value
        End Set
    End Property
    Public Property MemoCol1Width() As Integer
        Get
            Return pMemoCol1W
        End Get
        Set(ByVal Value As Integer)
            pMemoCol1W = Value
        End Set
    End Property
    Public Property MemoCol2Width() As Integer
        Get
            Return pMemoCol2W
        End Get
        Set(ByVal Value As Integer)
            pMemoCol2W = Value
        End Set
    End Property
    Public Property ClassTreeW() As Integer
        Get
            Return pClassTreeW
        End Get
        Set(ByVal Value As Integer)
            pClassTreeW = Value
        End Set
    End Property
    Public Property ClassTreeH() As Integer
        Get
            Return pClassTreeH
        End Get
        Set(ByVal Value As Integer)
            pClassTreeH = Value
        End Set
    End Property
#End Region
End Class
