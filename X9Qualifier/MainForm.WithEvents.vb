Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets methods marked Handles g_PresetsList attach to whatever instance is assigned
    ''' here, and reassigning the field moves those handlers to the new instance.
    ''' </summary>
    Private WithEvents g_PresetsList As PresetsList

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' The SuppressMessage attribute only tells code analysis not to report rule CA1823 for this
    ''' one field. It changes nothing at run time, and it is kept in the compiled metadata only when
    ''' CODE_ANALYSIS is defined.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance",
                                                     "CA1823:AvoidUnusedPrivateFields")> Friend WithEvents B_OpBW As CheckBox
    ''' <summary>
    ''' The attribute's argument list continues onto the next line after its comma, and the field
    ''' declaration follows on that continued line.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance",
                                                     "CA1823:AvoidUnusedPrivateFields")> Friend WithEvents B_OpDataMismatch As CheckBox
    ''' <summary>
    ''' Each field carries its own attribute, because a suppression covers only the declaration it
    ''' is attached to.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance",
                                                     "CA1823:AvoidUnusedPrivateFields")> Friend WithEvents B_OpWrongDataType As CheckBox
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance",
                                                     "CA1823:AvoidUnusedPrivateFields")> Friend WithEvents MenuAbortOp As MenuItem
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance",
                                                     "CA1823:AvoidUnusedPrivateFields")> Friend WithEvents ExitApp As MenuItem
#End Region


End Class
