''' <summary>
''' Holds a name, an integer id and a value kept as text. ToString returns only the name, which is
''' what controls such as a ComboBox display for the object, while code reads ItemData or ItemValue
''' from the selected item.
''' </summary>
Public Class MyList

    Private str_Name As String
    Private int_ID As Integer
    Private str_ValueOption As String

    Public Sub New()
        str_Name = ""
        int_ID = 0
        str_ValueOption = ""
    End Sub
    ''' <summary>
    ''' The value arrives as text, so a non-numeric string is accepted here and fails only when
    ''' ItemValue is read.
    ''' </summary>
    Public Sub New(ByVal str_in_Name As String, ByVal int_in_ID As Integer, Optional ByVal str_in_ValueOption As String = "")
        str_Name = str_in_Name
        int_ID = int_in_ID
        str_ValueOption = str_in_ValueOption
    End Sub

    Public Property ItemName() As String
        Get
            Return Me.str_Name
        End Get
        Set(ByVal value As String)
            Me.str_Name = value
        End Set
    End Property

    Public Property ItemData() As Integer
        Get
            Return Me.int_ID
        End Get
        Set(ByVal value As Integer)
            Me.int_ID = value
        End Set
    End Property

    Public Property ItemValue() As Integer
        Get
            ' Stored as text. The empty string left by the parameterless constructor or the optional
            ' argument's default reads 0, as ItemData does; CInt throws on other non-numeric text.
            If Me.str_ValueOption = "" Then Return 0
            Return CInt(Me.str_ValueOption)
        End Get
        Set(ByVal value As Integer)
            ' The value is stored with CStr, so the getter's CInt gives the same Integer back: -5
            ' is stored as "-5" and read as -5.
            Me.str_ValueOption = CStr(value)
        End Set
    End Property


    Public Overrides Function ToString() As String
        Return Me.str_Name
    End Function

End Class
