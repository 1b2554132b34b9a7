''' <summary>
''' Holds a driver number and a DirectShow flag, which only the two-argument constructor sets; the
''' parameterless one leaves them 0 and False. CloneTo overwrites both fields of another instance
''' with this one's values.
''' </summary>
Public Class GCamera

#Region "Property"
    Private m_NumDriver As Integer
    Private m_DirectShow As Boolean
#End Region

#Region "ReadOnly Property"

    Public ReadOnly Property NumDriver() As Integer
        Get
            Return m_NumDriver
        End Get
    End Property

    Public ReadOnly Property DirectShow() As Boolean
        Get
            Return m_DirectShow
        End Get
    End Property

#End Region

#Region "Constructor"
    Public Sub New()
    End Sub

    Public Sub New(ByVal numDriver As Integer, ByVal directShow As Boolean)
        m_NumDriver = numDriver
        m_DirectShow = directShow
    End Sub
#End Region

#Region "Friend Methods"
    Friend Sub CloneTo(ByVal Dest As GCamera)
        Dest.m_NumDriver = m_NumDriver
        Dest.m_DirectShow = m_DirectShow
    End Sub
#End Region

End Class
