' Stand-in for the Crystal Reports viewer control (CrystalDecisions.Windows.Forms): a plain
' control holding the report source and view index that ReportFormBase sets. It renders no report.
Namespace CrystalDecisions.Windows.Forms
    Public Class CrystalReportViewer
        Inherits System.Windows.Forms.Control
        Private mIndex As Integer = -1
        Private mSource As Object

        Public Property ActiveViewIndex() As Integer
            Get
                Return mIndex
            End Get
            Set(ByVal Value As Integer)
                mIndex = Value
            End Set
        End Property

        Public Property ReportSource() As Object
            Get
                Return mSource
            End Get
            Set(ByVal Value As Object)
                mSource = Value
            End Set
        End Property
    End Class
End Namespace
