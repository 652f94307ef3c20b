Imports System.Windows.Forms

Namespace Windows.Forms
#Region " Interface Definitions "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' An interface defining the requirements to allow a form ta be closed from a programming 
    ''' perspective. A form implementing this interface can be a DialogBox or a regular form.
    ''' </summary>
    ''' <remarks>
    ''' Allows removing code that is necessary to close the 'this' or 'maincontainer'.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Interface ICloseableForm

        ''' <summary>
        ''' Lets code close a dialog or a regular form without knowing its concrete type.
        ''' </summary>
        Sub CloseDialog()

#Region " Properties "
        ''' <summary>
        ''' Exposes the underlying Form so callers can reach Windows Forms members this interface
        ''' does not declare.
        ''' </summary>
        ReadOnly Property Form() As System.Windows.Forms.Form
#End Region

    End Interface

#End Region
End Namespace
