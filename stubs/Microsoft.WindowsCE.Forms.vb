' Stand-in for Microsoft.WindowsCE.Forms (the .NET Compact Framework's device forms library):
' InputPanel (the soft keyboard, a device: plain stand-in) and Message (a window message as the
' OpenNETCF.Windows.Forms.IMessageFilter stand-in hands it on). Called members only.

Namespace Microsoft.WindowsCE.Forms

    ''' <summary>
    ''' The soft input panel (on-screen keyboard). A desktop has a real keyboard, so the panel is
    ''' never shown: Enabled only keeps the value the forms give it.
    ''' </summary>
    Public Class InputPanel

#Region "Vars"

        Private boolEnabled As Boolean = False

#End Region

#Region "Properties"

        ''' <summary>
        ''' True while the soft keyboard is meant to be up.
        ''' </summary>
        Public Property Enabled() As Boolean
            Get
                Return boolEnabled
            End Get
            Set(ByVal Value As Boolean)
                boolEnabled = Value
            End Set
        End Property

#End Region

    End Class

    ''' <summary>
    ''' A window message as a message filter sees it. Filled by
    ''' OpenNETCF.Windows.Forms.ApplicationEx from the host's System.Windows.Forms.Message.
    ''' </summary>
    Public Structure Message

#Region "Vars"

        Private iMsg As Integer

#End Region

#Region "Methods"

        Friend Sub New(ByVal Msg As Integer)
            iMsg = Msg
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' The message number, e.g. &amp;H100 WM_KEYDOWN or &amp;H201 WM_LBUTTONDOWN.
        ''' </summary>
        Public ReadOnly Property Msg() As Integer
            Get
                Return iMsg
            End Get
        End Property

#End Region

    End Structure

End Namespace
