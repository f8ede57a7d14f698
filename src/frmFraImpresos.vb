''' <summary>
''' Ventana de impresión. El llamador pone Numero o QryDs, después PrintDoc, y llama a Show.
''' </summary>
Public Class frmFraImpresos
    Inherits System.Windows.Forms.Form

    Private mPrintDoc As String
    Private mQryDs As String
    Private mNumero As Long

    Public Property PrintDoc() As String
        Get
            Return mPrintDoc
        End Get
        Set(ByVal value As String)
            mPrintDoc = value
        End Set
    End Property
    Public Property QryDs() As String
        Get
            Return mQryDs
        End Get
        Set(ByVal value As String)
            mQryDs = value
        End Set
    End Property
    Public Property Numero() As Long
        Get
            Return mNumero
        End Get
        Set(ByVal value As Long)
            mNumero = value
        End Set
    End Property

End Class
