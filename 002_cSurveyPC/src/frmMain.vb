Imports System.Drawing.Drawing2D
Imports System.Media
Imports cSurveyPC.cSurvey.Base
Imports cSurveyPC.cSurvey.Parts
Imports DevExpress.XtraBars.Docking2010.Customization
Imports DevExpress.XtraTreeList

Namespace cSurveyPC
Partial Public Class frmMain
    Inherits cForm

#Region "Delegates"


#End Region
#Region "Constants"


#End Region
#Region "Private variables"
    ''' <summary>
    ''' WithEvents lets Handles clauses follow whichever survey is assigned; assigning a new one
    ''' detaches handlers from the previous one.
    ''' </summary>
    Private WithEvents oSurvey As cSurvey.cSurvey
    Private WithEvents oTools As cSurvey.Helper.Editor.cEditTools
    ''' <summary>
    ''' Plan, profile and 3D share one type, so separate fields let each bind its own handlers.
    ''' </summary>
    Private WithEvents oPlanTools As cSurvey.Helper.Editor.cEditDesignTools
    Private WithEvents oProfileTools As cSurvey.Helper.Editor.cEditDesignTools
    Private WithEvents o3DTools As cSurvey.Helper.Editor.cEditDesignTools
    Private WithEvents oVSB As VScrollBar
    Private WithEvents oHSB As HScrollBar
    Private WithEvents frmU As frmUndoManager
    Private WithEvents frmD As frmDisto
    Private WithEvents frmF As frmFind
    Private WithEvents frmV As frmPreview
    Private WithEvents frmS As frmScriptEditor
    Private WithEvents frmThP As frmTherionPad
    Private WithEvents frmProg As frmProgress
    Private WithEvents frmMFT As frmMainFloatingToolbar
#End Region

End Class
End Namespace
