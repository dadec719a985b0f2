' Prints a slip-by-slip sales detail listing with ActiveReports in unbound mode, producing one
' detail line per row of gDBTableM, grouped by store and by slip. DataInitialize registers the
' report fields, applies the global display options and fills the search-condition and
' column-heading labels. The engine then calls FetchData once per row until it sets EOF; each call
' copies the row into the fields and looks up names, the slip's tender row and the customer-layer
' row. Detail_Format shades each line and keeps the current slip's key in objKeyT, which the slip
' footer uses to read payment rows from gdtbTender. gDBTableM must already be filled when the
' report is constructed, because its row count is read then.
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document
Imports System.Drawing.Printing.PrinterSettings
Imports System.Drawing.Printing
''' <summary>
''' The class derives from ActiveReport, so the report engine drives every step through the events
''' handled below, and no method here is meant to be called directly by other code.
''' </summary>
Public Class RptMT0504A_Out

   Inherits ActiveReport

#Region " Private Member "
    ''' <summary>
    ''' Index of the next gDBTableM row that FetchData will read. It starts at 0 when the object is
    ''' constructed and advances by one per fetched row.
    ''' </summary>
    Private mintI As Integer = 0
    ''' <summary>
    ''' Counter that alternates the detail shading. It is set to 0 in DataInitialize, raised once
    ''' per detail line, and reset to 0 by each slip header, slip footer and store footer.
    ''' </summary>
    Private i As Integer = 1
    Private mintGyo As Integer
    Private mintDataMax As Integer
    ''' <summary>
    ''' Number of rows to print. It is taken from gDBTableM when the report object is constructed,
    ''' so rows added to that table afterwards are not fetched.
    ''' </summary>
    Private mintDitailMax As Integer = gDBTableM.Rows.Count
    Private mintMaxPage As Integer
    Private mintPage As Integer
    Private mbln1LinePrint As Boolean
    Private mintSeq As Integer
    Private mintTenpo As Integer

    Private mintInitFlag As Integer

    ''' <summary>
    ''' Row most recently read by FetchData. Detail_Format reads this same row to copy the slip key
    ''' into objKeyT.
    ''' </summary>
    Private mRow_M As DataRow
    ''' <summary>
    ''' Six-part key for gdtbTender.Rows.Find. Detail_Format fills elements 0 to 4 with the slip's
    ''' store, sales date, register, kind and slip number. The slip footer sets element 5 to choose
    ''' which tender row to read.
    ''' </summary>
    Private objKeyT(5) As Object
    ''' <summary>
    ''' Key of the slip read by the previous FetchData call. A change in its value marks the first
    ''' row of a new slip, and only then are the seller and staff fields refreshed.
    ''' </summary>
    Private mDenpKey As String

#End Region

    ''' <summary>
    ''' Loads the layout and binds the section and control variables before the engine raises any
    ''' event.
    ''' </summary>
    Sub New()
        MyBase.New()

        Call InitializeReport()
        mintGyo = 0

    End Sub

#Region " ActiveReports Designer generated code "

    ''' <summary>
    ''' Section variables are declared WithEvents so that the Format handlers below can attach to
    ''' them through Handles clauses.
    ''' </summary>
    Private WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader
    Private WithEvents GrpHTENPO As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents GrpHDENP As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents GrpFDENP As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents GrpFTENPO As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter

    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private Label19 As DataDynamics.ActiveReports.Label
    Private lblTENPOCD As DataDynamics.ActiveReports.Label
    Private lblTENPONM As DataDynamics.ActiveReports.Label
    Private lblH1 As DataDynamics.ActiveReports.Label
    Private lblH2 As DataDynamics.ActiveReports.Label
    Private lblH3 As DataDynamics.ActiveReports.Label
    Private lblH4 As DataDynamics.ActiveReports.Label
    Private lblH5 As DataDynamics.ActiveReports.Label
    Private lblH6 As DataDynamics.ActiveReports.Label
    Private lblH7 As DataDynamics.ActiveReports.Label
    Private lblH8 As DataDynamics.ActiveReports.Label
    Private lblH9 As DataDynamics.ActiveReports.Label
    Private lblH10 As DataDynamics.ActiveReports.Label
    Private lblH11 As DataDynamics.ActiveReports.Label
    Private lblH12 As DataDynamics.ActiveReports.Label
    Private lblH13 As DataDynamics.ActiveReports.Label
    Private lblH14 As DataDynamics.ActiveReports.Label
    Private lblH15 As DataDynamics.ActiveReports.Label
    Private lblH16 As DataDynamics.ActiveReports.Label
    Private lblH17 As DataDynamics.ActiveReports.Label
    Private lblH18 As DataDynamics.ActiveReports.Label
    Private lblH19 As DataDynamics.ActiveReports.Label
    Private lbl1 As DataDynamics.ActiveReports.Label
    Private lbl2 As DataDynamics.ActiveReports.Label
    Private lbl3 As DataDynamics.ActiveReports.Label
    Private lbl4 As DataDynamics.ActiveReports.Label
    Private lbl5 As DataDynamics.ActiveReports.Label
    Private lbl6 As DataDynamics.ActiveReports.Label
    Private lbl1Kara As DataDynamics.ActiveReports.Label
    Private lbl2Kara As DataDynamics.ActiveReports.Label
    Private lbl4Kara As DataDynamics.ActiveReports.Label
    Private lbl3Kara As DataDynamics.ActiveReports.Label
    Private lbl1From As DataDynamics.ActiveReports.Label
    Private lbl1To As DataDynamics.ActiveReports.Label
    Private lbl2From As DataDynamics.ActiveReports.Label
    Private lbl2To As DataDynamics.ActiveReports.Label
    Private lbl3From As DataDynamics.ActiveReports.Label
    Private lbl4From As DataDynamics.ActiveReports.Label
    Private lbl3To As DataDynamics.ActiveReports.Label
    Private lbl4To As DataDynamics.ActiveReports.Label
    Private lbl5Kara As DataDynamics.ActiveReports.Label
    Private lbl6Kara As DataDynamics.ActiveReports.Label
    Private lbl5From As DataDynamics.ActiveReports.Label
    Private lbl6From As DataDynamics.ActiveReports.Label
    Private lbl5To As DataDynamics.ActiveReports.Label
    Private lbl6To As DataDynamics.ActiveReports.Label
    Private lbl7 As DataDynamics.ActiveReports.Label
    Private lbl8 As DataDynamics.ActiveReports.Label
    Private lbl7Kara As DataDynamics.ActiveReports.Label
    Private lbl8Kara As DataDynamics.ActiveReports.Label
    Private lbl7From As DataDynamics.ActiveReports.Label
    Private lbl8From As DataDynamics.ActiveReports.Label
    Private lbl7To As DataDynamics.ActiveReports.Label
    Private lbl8To As DataDynamics.ActiveReports.Label
    Private lbl9 As DataDynamics.ActiveReports.Label
    Private lbl10 As DataDynamics.ActiveReports.Label
    Private lbl9Kara As DataDynamics.ActiveReports.Label
    Private lbl9From As DataDynamics.ActiveReports.Label
    Private lbl10From As DataDynamics.ActiveReports.Label
    Private lbl9To As DataDynamics.ActiveReports.Label
    Private lbl10To As DataDynamics.ActiveReports.Label
    Private lbl10Kara As DataDynamics.ActiveReports.Label
    Private LineHead As DataDynamics.ActiveReports.Line
    Private lbl12 As DataDynamics.ActiveReports.Label
    Private lbl11 As DataDynamics.ActiveReports.Label
    Private lbl13 As DataDynamics.ActiveReports.Label
    Private lblH20 As DataDynamics.ActiveReports.Label
    Private lblH21 As DataDynamics.ActiveReports.Label
    Private lblH102 As DataDynamics.ActiveReports.Label
    Private lblH101 As DataDynamics.ActiveReports.Label
    Private lblS_DATE As DataDynamics.ActiveReports.Label
    Private lblUTIME As DataDynamics.ActiveReports.Label
    Private lblREGNO As DataDynamics.ActiveReports.Label
    Private lblDENP As DataDynamics.ActiveReports.Label
    Private lblKUBNNM As DataDynamics.ActiveReports.Label
    Private lblKYAKU As DataDynamics.ActiveReports.Label
    Private lblHANBAI As DataDynamics.ActiveReports.Label
    Private lblKyakuNM As DataDynamics.ActiveReports.Label
    Private Label2 As DataDynamics.ActiveReports.Label
    Private lblTANTO As DataDynamics.ActiveReports.Label
    Private lblTANTONM As DataDynamics.ActiveReports.Label
    Private lblKYAKU_LAYER As DataDynamics.ActiveReports.Label
    Private lblKYAKU_LAYER_CD As DataDynamics.ActiveReports.Label
    Private lblGYO As DataDynamics.ActiveReports.Label
    Private lblSIIRE As DataDynamics.ActiveReports.Label
    Private lblJAN As DataDynamics.ActiveReports.Label
    Private lblBUMON As DataDynamics.ActiveReports.Label
    Private lblNM As DataDynamics.ActiveReports.Label
    Private lblKOSU As DataDynamics.ActiveReports.Label
    Private lblTENPO As DataDynamics.ActiveReports.Label
    Private lblDKINS As DataDynamics.ActiveReports.Label
    Private lblUKINS As DataDynamics.ActiveReports.Label
    Private lblNEBKS As DataDynamics.ActiveReports.Label
    Private lblURKEIS As DataDynamics.ActiveReports.Label
    Private lblURKEI As DataDynamics.ActiveReports.Label
    Private lblDKEI As DataDynamics.ActiveReports.Label
    Private lblDENP_KEY As DataDynamics.ActiveReports.Label
    Private lblEOSCD As DataDynamics.ActiveReports.Label
    Private lblErr As DataDynamics.ActiveReports.Label
    Private lblMenKubn As DataDynamics.ActiveReports.Label
    Private lblMenKin As DataDynamics.ActiveReports.Label
    Private lblMEMO1 As DataDynamics.ActiveReports.Label
    Private Label7 As DataDynamics.ActiveReports.Label
    Private lblSUM_T_KIN_10 As DataDynamics.ActiveReports.TextBox
    Private lblKAMOKUNM_10 As DataDynamics.ActiveReports.TextBox
    Private lblSUM_T_KIN_9 As DataDynamics.ActiveReports.TextBox
    Private lblKAMOKUNM_8 As DataDynamics.ActiveReports.TextBox
    Private lblSUM_T_KIN_8 As DataDynamics.ActiveReports.TextBox
    Private lblKAMOKUNM_9 As DataDynamics.ActiveReports.TextBox
    Private lblSUM_T_KIN_7 As DataDynamics.ActiveReports.TextBox
    Private lblKAMOKUNM_7 As DataDynamics.ActiveReports.TextBox
    Private lblSUM_T_KIN_6 As DataDynamics.ActiveReports.TextBox
    Private lblKAMOKUNM_6 As DataDynamics.ActiveReports.TextBox
    Private lblSUM_T_KIN_5 As DataDynamics.ActiveReports.TextBox
    Private lblKAMOKUNM_5 As DataDynamics.ActiveReports.TextBox
    Private lblSUM_T_KIN_4 As DataDynamics.ActiveReports.TextBox
    Private lblKAMOKUNM_4 As DataDynamics.ActiveReports.TextBox
    Private lblSUM_T_KIN_3 As DataDynamics.ActiveReports.TextBox
    Private lblKAMOKUNM_3 As DataDynamics.ActiveReports.TextBox
    Private lblSUM_T_KIN_2 As DataDynamics.ActiveReports.TextBox
    Private lblKAMOKUNM_2 As DataDynamics.ActiveReports.TextBox
    Private lblSUM_D_URKEIS As DataDynamics.ActiveReports.TextBox
    Private lblSUM_D_KOSU As DataDynamics.ActiveReports.TextBox
    Private Label33 As DataDynamics.ActiveReports.Label
    Private Line As DataDynamics.ActiveReports.Line
    Private lblSUM_T_KIN_1 As DataDynamics.ActiveReports.TextBox
    Private Label As DataDynamics.ActiveReports.Label
    Private lblKAMOKUNM_1 As DataDynamics.ActiveReports.TextBox
    Private Line3 As DataDynamics.ActiveReports.Line
    Private lblTMen_Tai As DataDynamics.ActiveReports.Label
    Private lblTMen_Kin As DataDynamics.ActiveReports.Label
    Private lblHMen_Tai As DataDynamics.ActiveReports.Label
    Private lblHMen_Kin As DataDynamics.ActiveReports.Label
    Private Line2 As DataDynamics.ActiveReports.Line

    ''' <summary>
    ''' Loads the layout from the embedded resource and binds each section and control to its
    ''' variable.
    ''' </summary>
    Public Sub InitializeReport()
        ' The resource name must match the embedded .rpx file. If it does not, the load fails and
        ' every cast below has nothing to bind to.
        Me.LoadLayout(Me.GetType, "MT0504A.RptMT0504A_Out.rpx")
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.GrpHTENPO = CType(Me.Sections("GrpHTENPO"), DataDynamics.ActiveReports.GroupHeader)
        Me.GrpHDENP = CType(Me.Sections("GrpHDENP"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GrpFDENP = CType(Me.Sections("GrpFDENP"), DataDynamics.ActiveReports.GroupFooter)
        Me.GrpFTENPO = CType(Me.Sections("GrpFTENPO"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        ' Controls are picked by their position in each section's collection, not by name. If the
        ' .rpx is reordered, a CType can fail or a variable can end up pointing at the wrong
        ' control.
        Me.txtHead = CType(Me.PageHeader.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.Label1 = CType(Me.PageHeader.Controls(1), DataDynamics.ActiveReports.Label)
        Me.Label3 = CType(Me.PageHeader.Controls(2), DataDynamics.ActiveReports.Label)
        Me.Label4 = CType(Me.PageHeader.Controls(3), DataDynamics.ActiveReports.Label)
        Me.txtPGMID = CType(Me.PageHeader.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtVer = CType(Me.PageHeader.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtSEQ = CType(Me.PageHeader.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.lblDATE = CType(Me.PageHeader.Controls(7), DataDynamics.ActiveReports.Label)
        Me.txtPage = CType(Me.PageHeader.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtTotalPage = CType(Me.PageHeader.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.Label5 = CType(Me.PageHeader.Controls(10), DataDynamics.ActiveReports.Label)
        Me.Label6 = CType(Me.PageHeader.Controls(11), DataDynamics.ActiveReports.Label)
        ' Store group header controls. Indices 0 to 70 cover the heading labels, the lbl1 to lbl13
        ' condition labels with their From, To and Kara parts, and the tax-free headings lblH101
        ' and lblH102.
        Me.Line1 = CType(Me.GrpHTENPO.Controls(0), DataDynamics.ActiveReports.Line)
        Me.Label19 = CType(Me.GrpHTENPO.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblTENPOCD = CType(Me.GrpHTENPO.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lblTENPONM = CType(Me.GrpHTENPO.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lblH1 = CType(Me.GrpHTENPO.Controls(4), DataDynamics.ActiveReports.Label)
        Me.lblH2 = CType(Me.GrpHTENPO.Controls(5), DataDynamics.ActiveReports.Label)
        Me.lblH3 = CType(Me.GrpHTENPO.Controls(6), DataDynamics.ActiveReports.Label)
        Me.lblH4 = CType(Me.GrpHTENPO.Controls(7), DataDynamics.ActiveReports.Label)
        Me.lblH5 = CType(Me.GrpHTENPO.Controls(8), DataDynamics.ActiveReports.Label)
        Me.lblH6 = CType(Me.GrpHTENPO.Controls(9), DataDynamics.ActiveReports.Label)
        Me.lblH7 = CType(Me.GrpHTENPO.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lblH8 = CType(Me.GrpHTENPO.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lblH9 = CType(Me.GrpHTENPO.Controls(12), DataDynamics.ActiveReports.Label)
        Me.lblH10 = CType(Me.GrpHTENPO.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lblH11 = CType(Me.GrpHTENPO.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lblH12 = CType(Me.GrpHTENPO.Controls(15), DataDynamics.ActiveReports.Label)
        Me.lblH13 = CType(Me.GrpHTENPO.Controls(16), DataDynamics.ActiveReports.Label)
        Me.lblH14 = CType(Me.GrpHTENPO.Controls(17), DataDynamics.ActiveReports.Label)
        Me.lblH15 = CType(Me.GrpHTENPO.Controls(18), DataDynamics.ActiveReports.Label)
        Me.lblH16 = CType(Me.GrpHTENPO.Controls(19), DataDynamics.ActiveReports.Label)
        Me.lblH17 = CType(Me.GrpHTENPO.Controls(20), DataDynamics.ActiveReports.Label)
        Me.lblH18 = CType(Me.GrpHTENPO.Controls(21), DataDynamics.ActiveReports.Label)
        Me.lblH19 = CType(Me.GrpHTENPO.Controls(22), DataDynamics.ActiveReports.Label)
        Me.lbl1 = CType(Me.GrpHTENPO.Controls(23), DataDynamics.ActiveReports.Label)
        Me.lbl2 = CType(Me.GrpHTENPO.Controls(24), DataDynamics.ActiveReports.Label)
        Me.lbl3 = CType(Me.GrpHTENPO.Controls(25), DataDynamics.ActiveReports.Label)
        Me.lbl4 = CType(Me.GrpHTENPO.Controls(26), DataDynamics.ActiveReports.Label)
        Me.lbl5 = CType(Me.GrpHTENPO.Controls(27), DataDynamics.ActiveReports.Label)
        Me.lbl6 = CType(Me.GrpHTENPO.Controls(28), DataDynamics.ActiveReports.Label)
        Me.lbl1Kara = CType(Me.GrpHTENPO.Controls(29), DataDynamics.ActiveReports.Label)
        Me.lbl2Kara = CType(Me.GrpHTENPO.Controls(30), DataDynamics.ActiveReports.Label)
        Me.lbl4Kara = CType(Me.GrpHTENPO.Controls(31), DataDynamics.ActiveReports.Label)
        Me.lbl3Kara = CType(Me.GrpHTENPO.Controls(32), DataDynamics.ActiveReports.Label)
        Me.lbl1From = CType(Me.GrpHTENPO.Controls(33), DataDynamics.ActiveReports.Label)
        Me.lbl1To = CType(Me.GrpHTENPO.Controls(34), DataDynamics.ActiveReports.Label)
        Me.lbl2From = CType(Me.GrpHTENPO.Controls(35), DataDynamics.ActiveReports.Label)
        Me.lbl2To = CType(Me.GrpHTENPO.Controls(36), DataDynamics.ActiveReports.Label)
        Me.lbl3From = CType(Me.GrpHTENPO.Controls(37), DataDynamics.ActiveReports.Label)
        Me.lbl4From = CType(Me.GrpHTENPO.Controls(38), DataDynamics.ActiveReports.Label)
        Me.lbl3To = CType(Me.GrpHTENPO.Controls(39), DataDynamics.ActiveReports.Label)
        Me.lbl4To = CType(Me.GrpHTENPO.Controls(40), DataDynamics.ActiveReports.Label)
        Me.lbl5Kara = CType(Me.GrpHTENPO.Controls(41), DataDynamics.ActiveReports.Label)
        Me.lbl6Kara = CType(Me.GrpHTENPO.Controls(42), DataDynamics.ActiveReports.Label)
        Me.lbl5From = CType(Me.GrpHTENPO.Controls(43), DataDynamics.ActiveReports.Label)
        Me.lbl6From = CType(Me.GrpHTENPO.Controls(44), DataDynamics.ActiveReports.Label)
        Me.lbl5To = CType(Me.GrpHTENPO.Controls(45), DataDynamics.ActiveReports.Label)
        Me.lbl6To = CType(Me.GrpHTENPO.Controls(46), DataDynamics.ActiveReports.Label)
        Me.lbl7 = CType(Me.GrpHTENPO.Controls(47), DataDynamics.ActiveReports.Label)
        Me.lbl8 = CType(Me.GrpHTENPO.Controls(48), DataDynamics.ActiveReports.Label)
        Me.lbl7Kara = CType(Me.GrpHTENPO.Controls(49), DataDynamics.ActiveReports.Label)
        Me.lbl8Kara = CType(Me.GrpHTENPO.Controls(50), DataDynamics.ActiveReports.Label)
        Me.lbl7From = CType(Me.GrpHTENPO.Controls(51), DataDynamics.ActiveReports.Label)
        Me.lbl8From = CType(Me.GrpHTENPO.Controls(52), DataDynamics.ActiveReports.Label)
        Me.lbl7To = CType(Me.GrpHTENPO.Controls(53), DataDynamics.ActiveReports.Label)
        Me.lbl8To = CType(Me.GrpHTENPO.Controls(54), DataDynamics.ActiveReports.Label)
        Me.lbl9 = CType(Me.GrpHTENPO.Controls(55), DataDynamics.ActiveReports.Label)
        Me.lbl10 = CType(Me.GrpHTENPO.Controls(56), DataDynamics.ActiveReports.Label)
        Me.lbl9Kara = CType(Me.GrpHTENPO.Controls(57), DataDynamics.ActiveReports.Label)
        Me.lbl9From = CType(Me.GrpHTENPO.Controls(58), DataDynamics.ActiveReports.Label)
        Me.lbl10From = CType(Me.GrpHTENPO.Controls(59), DataDynamics.ActiveReports.Label)
        Me.lbl9To = CType(Me.GrpHTENPO.Controls(60), DataDynamics.ActiveReports.Label)
        Me.lbl10To = CType(Me.GrpHTENPO.Controls(61), DataDynamics.ActiveReports.Label)
        Me.lbl10Kara = CType(Me.GrpHTENPO.Controls(62), DataDynamics.ActiveReports.Label)
        Me.LineHead = CType(Me.GrpHTENPO.Controls(63), DataDynamics.ActiveReports.Line)
        Me.lbl12 = CType(Me.GrpHTENPO.Controls(64), DataDynamics.ActiveReports.Label)
        Me.lbl11 = CType(Me.GrpHTENPO.Controls(65), DataDynamics.ActiveReports.Label)
        Me.lbl13 = CType(Me.GrpHTENPO.Controls(66), DataDynamics.ActiveReports.Label)
        Me.lblH20 = CType(Me.GrpHTENPO.Controls(67), DataDynamics.ActiveReports.Label)
        Me.lblH21 = CType(Me.GrpHTENPO.Controls(68), DataDynamics.ActiveReports.Label)
        Me.lblH102 = CType(Me.GrpHTENPO.Controls(69), DataDynamics.ActiveReports.Label)
        Me.lblH101 = CType(Me.GrpHTENPO.Controls(70), DataDynamics.ActiveReports.Label)
        ' Slip group header controls. They show the slip's date, time, register, slip number,
        ' kind, customer, seller, staff and customer layer.
        Me.lblS_DATE = CType(Me.GrpHDENP.Controls(0), DataDynamics.ActiveReports.Label)
        Me.lblUTIME = CType(Me.GrpHDENP.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblREGNO = CType(Me.GrpHDENP.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lblDENP = CType(Me.GrpHDENP.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lblKUBNNM = CType(Me.GrpHDENP.Controls(4), DataDynamics.ActiveReports.Label)
        Me.lblKYAKU = CType(Me.GrpHDENP.Controls(5), DataDynamics.ActiveReports.Label)
        Me.lblHANBAI = CType(Me.GrpHDENP.Controls(6), DataDynamics.ActiveReports.Label)
        Me.lblKyakuNM = CType(Me.GrpHDENP.Controls(7), DataDynamics.ActiveReports.Label)
        Me.Label2 = CType(Me.GrpHDENP.Controls(8), DataDynamics.ActiveReports.Label)
        Me.lblTANTO = CType(Me.GrpHDENP.Controls(9), DataDynamics.ActiveReports.Label)
        Me.lblTANTONM = CType(Me.GrpHDENP.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lblKYAKU_LAYER = CType(Me.GrpHDENP.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lblKYAKU_LAYER_CD = CType(Me.GrpHDENP.Controls(12), DataDynamics.ActiveReports.Label)
        ' Detail section controls, one per printed column of a sales line. They include the EOS
        ' code, the error mark and the two tax-free columns that DataInitialize may hide.
        Me.lblGYO = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.Label)
        Me.lblSIIRE = CType(Me.Detail.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblJAN = CType(Me.Detail.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lblBUMON = CType(Me.Detail.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lblNM = CType(Me.Detail.Controls(4), DataDynamics.ActiveReports.Label)
        Me.lblKOSU = CType(Me.Detail.Controls(5), DataDynamics.ActiveReports.Label)
        Me.lblTENPO = CType(Me.Detail.Controls(6), DataDynamics.ActiveReports.Label)
        Me.lblDKINS = CType(Me.Detail.Controls(7), DataDynamics.ActiveReports.Label)
        Me.lblUKINS = CType(Me.Detail.Controls(8), DataDynamics.ActiveReports.Label)
        Me.lblNEBKS = CType(Me.Detail.Controls(9), DataDynamics.ActiveReports.Label)
        Me.lblURKEIS = CType(Me.Detail.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lblURKEI = CType(Me.Detail.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lblDKEI = CType(Me.Detail.Controls(12), DataDynamics.ActiveReports.Label)
        Me.lblDENP_KEY = CType(Me.Detail.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lblEOSCD = CType(Me.Detail.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lblErr = CType(Me.Detail.Controls(15), DataDynamics.ActiveReports.Label)
        Me.lblMenKubn = CType(Me.Detail.Controls(16), DataDynamics.ActiveReports.Label)
        Me.lblMenKin = CType(Me.Detail.Controls(17), DataDynamics.ActiveReports.Label)
        ' Slip footer controls. They hold the memo, the slip totals, ten payment name and amount
        ' pairs, and the tax-free totals filled by GrpFDENP_Format.
        Me.lblMEMO1 = CType(Me.GrpFDENP.Controls(0), DataDynamics.ActiveReports.Label)
        Me.Label7 = CType(Me.GrpFDENP.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblSUM_T_KIN_10 = CType(Me.GrpFDENP.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.lblKAMOKUNM_10 = CType(Me.GrpFDENP.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.lblSUM_T_KIN_9 = CType(Me.GrpFDENP.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.lblKAMOKUNM_8 = CType(Me.GrpFDENP.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.lblSUM_T_KIN_8 = CType(Me.GrpFDENP.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.lblKAMOKUNM_9 = CType(Me.GrpFDENP.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.lblSUM_T_KIN_7 = CType(Me.GrpFDENP.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.lblKAMOKUNM_7 = CType(Me.GrpFDENP.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.lblSUM_T_KIN_6 = CType(Me.GrpFDENP.Controls(10), DataDynamics.ActiveReports.TextBox)
        Me.lblKAMOKUNM_6 = CType(Me.GrpFDENP.Controls(11), DataDynamics.ActiveReports.TextBox)
        Me.lblSUM_T_KIN_5 = CType(Me.GrpFDENP.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.lblKAMOKUNM_5 = CType(Me.GrpFDENP.Controls(13), DataDynamics.ActiveReports.TextBox)
        Me.lblSUM_T_KIN_4 = CType(Me.GrpFDENP.Controls(14), DataDynamics.ActiveReports.TextBox)
        Me.lblKAMOKUNM_4 = CType(Me.GrpFDENP.Controls(15), DataDynamics.ActiveReports.TextBox)
        Me.lblSUM_T_KIN_3 = CType(Me.GrpFDENP.Controls(16), DataDynamics.ActiveReports.TextBox)
        Me.lblKAMOKUNM_3 = CType(Me.GrpFDENP.Controls(17), DataDynamics.ActiveReports.TextBox)
        Me.lblSUM_T_KIN_2 = CType(Me.GrpFDENP.Controls(18), DataDynamics.ActiveReports.TextBox)
        Me.lblKAMOKUNM_2 = CType(Me.GrpFDENP.Controls(19), DataDynamics.ActiveReports.TextBox)
        Me.lblSUM_D_URKEIS = CType(Me.GrpFDENP.Controls(20), DataDynamics.ActiveReports.TextBox)
        Me.lblSUM_D_KOSU = CType(Me.GrpFDENP.Controls(21), DataDynamics.ActiveReports.TextBox)
        Me.Label33 = CType(Me.GrpFDENP.Controls(22), DataDynamics.ActiveReports.Label)
        Me.Line = CType(Me.GrpFDENP.Controls(23), DataDynamics.ActiveReports.Line)
        Me.lblSUM_T_KIN_1 = CType(Me.GrpFDENP.Controls(24), DataDynamics.ActiveReports.TextBox)
        Me.Label = CType(Me.GrpFDENP.Controls(25), DataDynamics.ActiveReports.Label)
        Me.lblKAMOKUNM_1 = CType(Me.GrpFDENP.Controls(26), DataDynamics.ActiveReports.TextBox)
        Me.Line3 = CType(Me.GrpFDENP.Controls(27), DataDynamics.ActiveReports.Line)
        Me.lblTMen_Tai = CType(Me.GrpFDENP.Controls(28), DataDynamics.ActiveReports.Label)
        Me.lblTMen_Kin = CType(Me.GrpFDENP.Controls(29), DataDynamics.ActiveReports.Label)
        Me.lblHMen_Tai = CType(Me.GrpFDENP.Controls(30), DataDynamics.ActiveReports.Label)
        Me.lblHMen_Kin = CType(Me.GrpFDENP.Controls(31), DataDynamics.ActiveReports.Label)
        Me.Line2 = CType(Me.GrpFTENPO.Controls(0), DataDynamics.ActiveReports.Line)
    End Sub

#End Region

    ''' <summary>
    ''' Runs once before any data is fetched. It applies the display options, writes the condition
    ''' labels, registers every unbound field, and resets the counters that FetchData and
    ''' Detail_Format rely on.
    ''' </summary>
    Private Sub RptMT0504A_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize
        '--------------------------------------------------------------------
        '機能：初期処理
        '引数：なし
        '戻値：なし
        '備考：
        '--------------------------------------------------------------------
        If gintIniTotalPage = 1 Then

            ' Single total-page mode moves Label6 to a new left position and sets txtTotalPage to
            ' a report-wide running summary. It also hides the per-page number and its caption.
            Label6.Left = 9.66
            Me.txtTotalPage.SummaryRunning = DataDynamics.ActiveReports.SummaryRunning.All
            Me.txtPage.Visible = False
            Me.Label5.Visible = False
        End If
        ' When this option is 0, the two heading labels and two detail columns bound to DKINS and
        ' DKEI are hidden. FetchData still fills those fields.
        If gintIni下代表示 = 0 Then
            Me.lblH14.Visible = False
            Me.lblH19.Visible = False
            Me.lblDKINS.Visible = False
            Me.lblDKEI.Visible = False
        End If
        ' Without tax-free handling, the tax-free headings, the two detail columns and the four
        ' footer labels are all hidden. FetchData and the footer skip their own tax-free steps
        ' under the same flag.
        If gintTaxFree = 0 Then
            Me.lblH101.Visible = False
            Me.lblH102.Visible = False
            Me.lblMenKubn.Visible = False
            Me.lblMenKin.Visible = False


            Me.lblHMen_Kin.Visible = False
            Me.lblHMen_Tai.Visible = False
            Me.lblTMen_Kin.Visible = False
            Me.lblTMen_Tai.Visible = False
        End If
        ' The EOS code column is shown only when gintEOSCD is nonzero. FetchData writes EOSCD only
        ' when the flag equals 1.
        If gintEOSCD = 0 Then
            Me.lblEOSCD.Visible = False
        End If


        ' Condition and heading labels are filled here, once per run, because they sit in the
        ' store header and do not depend on any data row.
        Call sub検索条件設定処理()

        ' Both group footers are made visible unconditionally, whatever the layout file says.
        Me.GrpFDENP.Visible = True
        Me.GrpFTENPO.Visible = True
        ' In unbound mode, every name given to Fields(...) in FetchData must be added here first.
        ' A field that is not registered fails when FetchData assigns it.
        With Fields
            .Add("PGMID")
            .Add("VER")
            .Add("SEQ")
            .Add("DATE")
            .Add("TITLE")

            '---------- 関連項目（グルーピング等に使用） ----------
            .Add("DENP_KEY")

            '---------- 帳票ヘッダー ----------
            .Add("TENPO")
            .Add("TENPOCD")
            .Add("TENPONM")
            .Add("S_DATE")          '売上日付
            .Add("UTIME")           '売上時間
            .Add("REGNO")           'レジ番号
            .Add("DENP")            '伝票番号
            .Add("KUBNNM")          '区分名称
            .Add("KYAKU")           '顧客コード
            .Add("KYAKUNM")         '顧客名
            .Add("TANTO")           '担当者
            .Add("GYO")             '行数

            '---------- 明細部 ----------
            .Add("JAN")             'ＪＡＮコード
            .Add("SIIRE")           '仕入先コード
            .Add("BUMON")           '部門
            .Add("NM")              '商品
            .Add("KOSU")            '個数
            .Add("DKINS")           '打ち込み数
            .Add("UKINS")           '売上数
            .Add("NEBKS")           '値引数
            .Add("URKEIS")          '売上金額
            .Add("URKEI")           '消費対象額
            .Add("DKEI")            '打ち込み対象額
            .Add("TANTONM")
            .Add("EOSCD")           'ＥＯＳコード
            .Add("ERR")             'エラー
            .Add("MEMO1")
            .Add("HANBAI")          '販売者
            .Add("HANBAINM")        '販売者名
        End With

        ' Setting the key to Nothing makes the first FetchData comparison differ. VB treats a
        ' Nothing string as empty, and DENP_KEY is never empty, so the first row always loads the
        ' seller and staff.
        mDenpKey = Nothing

        ' Fields for the customer layer and the tax-free columns, added in a second group. They
        ' must still be registered before the first fetch.
        With Fields
            .Add("KYAKU_LAYER_CD")
            .Add("KYAKU_LAYER")
            .Add("MENKUBN")
            .Add("MENKIN")
        End With

        ' Resets the shading counter and the page and line counters before the first row.
        Me.i = 0
        mintPage = 0
        mintGyo = 0
        mbln1LinePrint = True


        ' Title, program id, version, sequence and print time are set once here. FetchData never
        ' reassigns them, so every page shows the same values.
        Fields("TITLE").Value = gHeaderTitle
        Fields("PGMID").Value = gstrPGMID
        Fields("VER").Value = gstrVER
        ' The print sequence number is formatted with at least one digit, so 0 prints as "0" and
        ' 123 prints as "123".
        Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        ' Print timestamp in the header's fixed label pattern, taken from the clock once at report
        ' start.
        Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        ' Sets the progress display's maximum to the row count. FetchData advances slot 1 toward
        ' this value.
        gcntFP.mcntFPintPbar(0) = mintDitailMax

    End Sub

    '実データをフィールドへ受け渡し
   Private Sub RptMT0504A_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData
        '--------------------------------------------------------------------
        '機能：フィールドへのデータの取得
        '引数：なし
        '戻値：なし
        '備考：
        '--------------------------------------------------------------------
       Dim mRow_Tender As DataRow
       ' One key array is reused for two lookups. It is resized to six elements for gdtbTender and
       ' later to ten for gDBTableT.
       Dim objKey(9) As Object
       Dim mBlnsyohn As Boolean


       ' Ends the data once every row has been consumed. With an empty table, mintDitailMax is 0,
       ' the test 0 > -1 is true, and no detail line prints.
       If mintI > mintDitailMax - 1 Then
           eArgs.EOF = True
           Exit Sub
       End If


        '----------帳票ヘッダー ----------

       mRow_M = gDBTableM.Rows(mintI)

       ' Store number without padding, for example 12 becomes "12". TENPOCD gets the same text.
       Fields("TENPO").Value = Format(mRow_M("TENPO"), "####0")
       Fields("TENPOCD").Value = Format(mRow_M("TENPO"), "####0")
       ' Store name looked up from the store code on each row.
       Fields("TENPONM").Value = FncTenpo_Nm_Get(mRow_M("TENPO"))

       ' Builds a fixed-width slip key from seven zero-padded parts of 8, 5, 4, 2, 13, 8 and 8
       ' digits, 48 characters in all. For example, store 12 contributes "00012". Because every
       ' part has a fixed width, two different slips cannot produce the same string.
       Fields("DENP_KEY").Value = Format(mRow_M("S_DATE"), "00000000") & _
                                             Format(mRow_M("TENPO"), "00000") & _
                                             Format(mRow_M("REGNO"), "0000") & _
                                             Format(mRow_M("KUBN"), "00") & _
                                             Format(mRow_M("KYAKU"), "0000000000000") & _
                                             Format(mRow_M("DDATE"), "00000000") & _
                                             Format(mRow_M("DENP"), "00000000")

       ' Sales date number shown with slashes. For example, 12345678 becomes "1234/56/78".
       Fields("S_DATE").Value = Format(mRow_M("S_DATE"), "0000/00/00")
       ' The time column holds six digits. Dividing by 100 and truncating drops the last two, so
       ' 143059 becomes 1430 and prints as "14:30".
       Fields("UTIME").Value = Format(Int(CInt(mRow_M("UTIME")) / 100), "00:00")
       Fields("REGNO").Value = Format(mRow_M("REGNO"), "###0")
       Fields("DENP").Value = Format(mRow_M("DENP"), "#######0")

       ' Kind 1 shows 売上 and kind 2 shows 返品. Any other value leaves the kind name blank.
       Select Case CInt(mRow_M("KUBN"))
           Case 1
               Fields("KUBNNM").Value = "売上"
           Case 2
               Fields("KUBNNM").Value = "返品"
           Case Else
               Fields("KUBNNM").Value = ""
       End Select

       ' Customer code without leading zeros, up to 13 digits. The customer name is looked up
       ' separately on each row.
       Fields("KYAKU").Value = Format(mRow_M("KYAKU"), "############0")
       Fields("KYAKUNM").Value = Fnc顧客名称取得(mRow_M("KYAKU"))


       ' Only the first row of each slip refreshes the seller and staff. Later rows of the same
       ' slip write nothing new to HANBAI, HANBAINM, TANTO or TANTONM.
       If mDenpKey <> Fields("DENP_KEY").Value.ToString Then

           ' gdtbTender is searched with six key values, in the order store, sales date, register,
           ' kind and slip number, followed by a sub-number.
           ReDim objKey(5)

           objKey(0) = mRow_M("TENPO")
           objKey(1) = mRow_M("S_DATE")
           objKey(2) = mRow_M("REGNO")
           objKey(3) = mRow_M("KUBN")
           objKey(4) = mRow_M("DENP")
           ' Sub-number 0 selects the slip's total row, the same row that the slip footer reads as
           ' case 0. The seller code is taken from it.
           objKey(5) = 0

           ' Rows.Find needs gdtbTender to have a six-column primary key in exactly this order. It
           ' returns Nothing when there is no match.
           mRow_Tender = gdtbTender.Rows.Find(objKey)

           ' When no total row exists, the seller fields are not written for this slip.
           If mRow_Tender Is Nothing Then

           Else
               Fields("HANBAI").Value = Format(mRow_Tender("HANBAI"), "####0")
               Fields("HANBAINM").Value = Fnc担当者名称取得(mRow_Tender("HANBAI"))
           End If

           '関連項目（結合キー用）
           mDenpKey = Fields("DENP_KEY").Value.ToString

           ' Staff code and name come from the detail row itself, not from the tender table.
           Fields("TANTO").Value = Format(mRow_M("TANTO"), "####0")
           Fields("TANTONM").Value = Fnc担当者名称取得(mRow_M("TANTO"))
       End If


       ' Line number and the codes are formatted first. JAN, BUMON and NM may be rewritten below
       ' depending on the kind of line.
       Fields("GYO").Value = Format(mRow_M("GYO"), "##0")
       Fields("JAN").Value = Format(mRow_M("JAN"), "############0")
       Fields("SIIRE").Value = Format(mRow_M("SIIRE"), "#####0")
       Fields("BUMON").Value = Format(mRow_M("BUMON"), "###0")

       ' A JAN of 0 marks a department-level line. Its name comes from the department master
       ' instead of the product master, and its EOS code is blanked.
       If CLng(mRow_M("JAN")) = 0 Then
           '部門行
           Fields("BUMON").Value = Format(mRow_M("BUMON"), "###0")
           ' The EOS code is blanked so that a department line does not show the code of the
           ' product line before it.
           If gintEOSCD = 1 Then
               Fields("EOSCD").Value = ""
           End If

           ' Department name for a department-level line.
           Fields("NM").Value = fncBUMON_Nm_Get(mRow_M("BUMON"))

       Else
           '商品行

           Fields("JAN").Value = Format(mRow_M("JAN"), "############0")

           ' For a product line, the EOS code is looked up by store and JAN. Formatting with "#"
           ' turns 0 into an empty string and leaves 123 as "123".
           If gintEOSCD = 1 Then
               Fields("EOSCD").Value = Format(FncEOSCD_Get(mRow_M("TENPO"), mRow_M("JAN")), "#")
           End If

           ' ReDim without Preserve discards the previous entry, so the product lookup always
           ' starts from a single fresh element.
           ReDim gobjSyohn.mudtSYOHN(0)

           With gobjSyohn
               .mudtSYOHN(0).mintKAISYA = gintIni会社
               .mudtSYOHN(0).mintTENPO = mRow_M("TENPO")
               .mudtSYOHN(0).mlngCD = mRow_M("JAN")

               ' The product lookup reads company, store and JAN from mudtSYOHN(0) and writes the
               ' name back into the same element when it succeeds.
               mBlnsyohn = gobjSyohn.fnc商品_get()

               ' A found product prints its own name. Otherwise, the text of message 87 is printed
               ' in place of the name, if that message can be read.
               If mBlnsyohn = True Then
                   Fields("NM").Value = .mudtSYOHN(0).mstrNM
               Else

                   With gobjCommDB
                       If .FncGET_MSG(87, 87) = True Then
                           Fields("NM").Value = .mstrMsg_1
                       End If
                   End With
               End If
           End With
       End If


       ' Quantities and amounts use thousands separators. For example, 1234567 prints as
       ' "1,234,567" and -1500 prints as "-1,500".
       Fields("KOSU").Value = Format(mRow_M("KOSU"), "###,##0")
       Fields("DKINS").Value = Format(mRow_M("DKINS"), "###,##0")
       ' The UKINS field is filled from the URKINS column. The column name in the source row
       ' differs from the field name.
       Fields("UKINS").Value = Format(mRow_M("URKINS"), "###,##0")
       Fields("NEBKS").Value = Format(mRow_M("NEBKS"), "###,##0")
       Fields("URKEIS").Value = Format(mRow_M("URKEIS"), "###,##0")
       Fields("URKEI").Value = Format(mRow_M("URKEI"), "###,##0")
       Fields("DKEI").Value = Format(mRow_M("DKEI"), "###,##0")


       ' A DELDATE of 99999999 puts the エラー mark on the line. Any other date leaves the column
       ' blank.
       If CInt(mRow_M("DELDATE")) = 99999999 Then

           Fields("ERR").Value = "エラー"

       Else

           Fields("ERR").Value = ""

       End If

       '----- 免税情報 -----

       If gintTaxFree = 1 Then

           ' Tax-free columns are filled only when tax-free handling is on. Formatting the kind
           ' with "#" turns 0 into an empty string.
           Fields("MENKUBN").Value = Format(mRow_M("MENKUBN"), "#")
           Fields("MENKIN").Value = Format(mRow_M("MEN_KIN"), "#,##0")

       End If

       ' gDBTableT is keyed differently from gdtbTender. Company comes first, date comes before
       ' store, and customer, DDATE and line number 1 (the slip's total row) are added before a
       ' trailing 0. The ten values must match that table's primary key in number and order.
       ReDim objKey(9)

       objKey(0) = gintIni会社
       objKey(1) = mRow_M("S_DATE")
       objKey(2) = mRow_M("TENPO")
       objKey(3) = mRow_M("REGNO")
       objKey(4) = mRow_M("KUBN")
       objKey(5) = mRow_M("KYAKU")
       objKey(6) = mRow_M("DDATE")
       objKey(7) = mRow_M("DENP")
       objKey(8) = 1
       objKey(9) = 0

       ' Looks up the slip's total row in gDBTableT using the ten-part key built above, to get the
       ' customer layer.
       mRow_Tender = gDBTableT.Rows.Find(objKey)

       ' When there is no matching total row, both layer fields are blanked, so the previous
       ' slip's layer does not carry over.
       If mRow_Tender Is Nothing Then

           Fields("KYAKU_LAYER_CD").Value = ""
           Fields("KYAKU_LAYER").Value = ""


       Else

           ' The layer code prints without padding, and its name is read with FncSNAME_Get under
           ' category 20.
           Fields("KYAKU_LAYER_CD").Value = Format(mRow_Tender("KYKSO"), "##0")
           Fields("KYAKU_LAYER").Value = FncSNAME_Get(20, mRow_Tender("KYKSO"))

       End If


       ' Advances to the next source row. The EOF test at the top of the next call compares
       ' against this value.
       mintI = mintI + 1

       ' Reports progress as rows fetched so far, against the maximum set in DataInitialize.
       gcntFP.mcntFPintPbar(1) = mintI
       gcntFP.cntsubFP_Disp(6)

       ' Tells the engine that a row was supplied and that it should format it and call FetchData
       ' again.
       eArgs.EOF = False

    End Sub

#Region " Detail用関数 "

    ''' <summary>
    ''' Formats each printed detail line. It adds a bookmark, alternates the background and saves
    ''' the current slip's key for the slip footer.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        '--------------------------------------------------------------------
        '機能：
        '引数：なし
        '戻値：なし
        '備考：
        '--------------------------------------------------------------------
        Detail.AddBookmark("(店舗：" & lblTENPO.Text & ")" & lblTENPONM.Text & "\(売上日付：" & lblS_DATE.Text & _
                         ")\(Reg：" & lblREGNO.Text & ")\(区分：" & lblKUBNNM.Text & ")\(伝票番号：" & lblDENP.Text & ")")

        '--------------------------------------------------------------------

        If i Mod 2 = 0 Then
            ' An even counter gives white and an odd counter gives light grey. Since the slip
            ' header resets the counter to 0, each slip's first line is white, and lines then
            ' alternate white, grey, white.
            Me.Detail.BackColor = Color.White
        Else
            Me.Detail.BackColor = Color.WhiteSmoke
        End If

        ' Advances the shading counter. Resetting it in the headers and footers keeps the pattern
        ' starting fresh for every slip.
        i = i + 1

        ' Copies the slip key from the line now being formatted. The slip footer is formatted only
        ' after the engine has fetched the next record to detect the group change, so mRow_M may
        ' already belong to the next slip by then. objKeyT keeps the last printed slip.
        objKeyT(0) = mRow_M("TENPO")
        objKeyT(1) = mRow_M("S_DATE")
        objKeyT(2) = mRow_M("REGNO")
        objKeyT(3) = mRow_M("KUBN")
        objKeyT(4) = mRow_M("DENP")
        '--------------------------------------------------------------------

    End Sub

#End Region

#Region " GrpFDENP関連"

    ''' <summary>
    ''' Blanks every payment name and amount, the memo and the tax-free texts before the slip footer
    ''' is filled. Categories with no tender row then show empty instead of the previous slip's
    ''' values.
    ''' </summary>
    Private Sub sub入金関係項目初期化処理()
        '--------------------------------------------------------------------
        '機能：
        '引数：なし
        '戻値：なし
        '備考：
        '--------------------------------------------------------------------
        lblKAMOKUNM_1.Text = ""
        lblSUM_T_KIN_1.Text = ""

        lblKAMOKUNM_2.Text = ""
        lblSUM_T_KIN_2.Text = ""

        lblKAMOKUNM_3.Text = ""
        lblSUM_T_KIN_3.Text = ""

        lblKAMOKUNM_4.Text = ""
        lblSUM_T_KIN_4.Text = ""

        lblKAMOKUNM_5.Text = ""
        lblSUM_T_KIN_5.Text = ""

        lblKAMOKUNM_6.Text = ""
        lblSUM_T_KIN_6.Text = ""

        lblKAMOKUNM_7.Text = ""
        lblSUM_T_KIN_7.Text = ""

        lblKAMOKUNM_8.Text = ""
        lblSUM_T_KIN_8.Text = ""

        lblKAMOKUNM_9.Text = ""
        lblSUM_T_KIN_9.Text = ""

        lblKAMOKUNM_10.Text = ""
        lblSUM_T_KIN_10.Text = ""

        lblMEMO1.Text = ""

        ' The tax-free captions are cleared together with their amounts, so both appear only when
        ' the key-82 row exists for the slip.
        lblHMen_Tai.Text = ""
        lblHMen_Kin.Text = ""

        lblTMen_Tai.Text = ""
        lblTMen_Kin.Text = ""

    End Sub

#End Region

    ''' <summary>
    ''' A new slip restarts the shading so that its first detail line is white.
    ''' </summary>
    Private Sub GrpHDENP_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpHDENP.Format
        '--------------------------------------------------------------------
        '機能：
        '引数：なし
        '戻値：なし
        '備考：
        '--------------------------------------------------------------------
        Me.i = 0

    End Sub

    ''' <summary>
    ''' Fills the slip footer from gdtbTender, using the slip key saved by Detail_Format and varying
    ''' the sixth key part.
    ''' </summary>
    Private Sub GrpFDENP_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpFDENP.Format
        '--------------------------------------------------------------------
        '機能：伝票フッター
        '引数：なし
        '戻値：なし
        '備考：
        '--------------------------------------------------------------------
        Me.i = 0

        ' Clearing must come before the lookups. If it came after, it would erase what the loop
        ' writes.
        Call sub入金関係項目初期化処理()

        Dim mRow_Tender As DataRow

        ' This loop variable is local and shadows the shading counter field Me.i, which keeps the
        ' 0 set just above. Sub-numbers 0 to 10 are probed in turn.
        For i As Integer = 0 To 10
            ' Only the sixth part changes. Parts 0 to 4 still hold the last detail line's slip
            ' key.
            objKeyT(5) = i

            ' A missing sub-number leaves that footer pair blank, as cleared above. The loop
            ' simply moves on.
            mRow_Tender = gdtbTender.Rows.Find(objKeyT)

            If mRow_Tender Is Nothing Then

            Else

                ' Sub-number 0 is the slip's total row. Sub-numbers 1 to 10 each fill one payment
                ' name and amount pair.
                Select Case i

                    Case 0

                        ' Slip totals for quantity and amount come from the total row, along with
                        ' its memo text.
                        lblSUM_D_KOSU.Text = Format(mRow_Tender("KOSU"), "###,##0")
                        lblSUM_D_URKEIS.Text = Format(mRow_Tender("KINGAKU"), "###,##0")
                        lblMEMO1.Text = mRow_Tender("MEMO1").ToString
                    Case 1
                        ' Each payment name is read from FncSNAME_Get under category 7, with the
                        ' sub-number as the code. Sub-number 3, for example, fills lblKAMOKUNM_3
                        ' and lblSUM_T_KIN_3.
                        lblKAMOKUNM_1.Text = FncSNAME_Get(7, 1) '科目名
                        lblSUM_T_KIN_1.Text = Format(mRow_Tender("KINGAKU"), "###,##0")
                    Case 2
                        lblKAMOKUNM_2.Text = FncSNAME_Get(7, 2)
                        lblSUM_T_KIN_2.Text = Format(mRow_Tender("KINGAKU"), "###,##0")
                    Case 3
                        lblKAMOKUNM_3.Text = FncSNAME_Get(7, 3)
                        lblSUM_T_KIN_3.Text = Format(mRow_Tender("KINGAKU"), "###,##0")
                    Case 4
                        lblKAMOKUNM_4.Text = FncSNAME_Get(7, 4)
                        lblSUM_T_KIN_4.Text = Format(mRow_Tender("KINGAKU"), "###,##0")
                    Case 5
                        lblKAMOKUNM_5.Text = FncSNAME_Get(7, 5)
                        lblSUM_T_KIN_5.Text = Format(mRow_Tender("KINGAKU"), "###,##0")
                    Case 6
                        lblKAMOKUNM_6.Text = FncSNAME_Get(7, 6)
                        lblSUM_T_KIN_6.Text = Format(mRow_Tender("KINGAKU"), "###,##0")
                    Case 7
                        lblKAMOKUNM_7.Text = FncSNAME_Get(7, 7)
                        lblSUM_T_KIN_7.Text = Format(mRow_Tender("KINGAKU"), "###,##0")
                    Case 8
                        lblKAMOKUNM_8.Text = FncSNAME_Get(7, 8)
                        lblSUM_T_KIN_8.Text = Format(mRow_Tender("KINGAKU"), "###,##0")
                    Case 9
                        lblKAMOKUNM_9.Text = FncSNAME_Get(7, 9)
                        lblSUM_T_KIN_9.Text = Format(mRow_Tender("KINGAKU"), "###,##0")
                    Case 10
                        lblKAMOKUNM_10.Text = FncSNAME_Get(7, 10)
                        lblSUM_T_KIN_10.Text = Format(mRow_Tender("KINGAKU"), "###,##0")
                End Select
            End If

            ' The tax-free row uses sub-number 82. The lookup sits inside the loop, so it runs on
            ' every pass. The next pass overwrites objKeyT(5) with the loop value before its own
            ' search, so the probing of 0 to 10 is not affected.
            If gintTaxFree = 1 Then
                objKeyT(5) = 82
                mRow_Tender = gdtbTender.Rows.Find(objKeyT)
                ' Without a key-82 row, the tax-free texts stay blank and the loop continues with
                ' the next sub-number.
                If mRow_Tender Is Nothing Then Continue For

                lblHMen_Tai.Text = "免税対象額"
                lblHMen_Kin.Text = "免税金額"
                ' Tax-free base and tax-free amount are taken from the key-82 row and formatted
                ' with thousands separators.
                lblTMen_Tai.Text = Format(mRow_Tender("MEN_TAI"), "###,##0")
                lblTMen_Kin.Text = Format(mRow_Tender("MEN_KIN"), "###,##0")

            End If

        Next

    End Sub

    ''' <summary>
    ''' The end of a store group also restarts the shading counter.
    ''' </summary>
    Private Sub GrpFTENPO_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpFTENPO.Format
        '--------------------------------------------------------------------
        '機能：
        '引数：なし
        '戻値：なし
        '備考：
        '--------------------------------------------------------------------
        Me.i = 0

    End Sub
#Region " 検索条件設定関数 "

    ''' <summary>
    ''' Builds the search-condition labels and the column headings in the store header from the
    ''' print-range form and the global heading data.
    ''' </summary>
    Private Sub sub検索条件設定処理()

        Dim dtb As DataTable
        Dim dtbTitle As New DataTable
        Dim intmax As Integer
        Dim mstrsort As String = " POSY "

        ' Gives the work table its five columns and their defaults before any row is added.
        Call subdtbTitle_New_Set(dtbTitle)
        ' intmax counts from -1, so after the fill it holds the index of the last row. Three
        ' conditions leave it at 2, and none leaves it at -1.
        intmax = -1
        Call Sub検索条件格納(dtbTitle, intmax)


        ' The rows are sorted by POSY through a DataView and copied into an empty clone. Clone
        ' copies only the schema and defaults, and ImportRow copies each row's values, in the
        ' view's sorted order.
        Dim dtv As DataView              'データビュー
        dtv = dtbTitle.DefaultView       'データビュー
        dtb = dtbTitle.Clone()            'データテーブル作成
        dtv.Sort = mstrsort              'キーソート
        For Each drv As DataRowView In dtv
            dtb.ImportRow(drv.Row)
        Next

        ' The unsorted rows are discarded, and the sorted copy replaces the table. The condition
        ' labels are then filled from top to bottom in POSY order, not in category order.
        dtbTitle.Clear()

        dtbTitle = dtb
        ' Displays up to ten sorted conditions. intmax passes the number of rows to show.
        Call Sub検索条件設定(dtbTitle, intmax)
        dtbTitle = Nothing

        Dim intGbx As Integer

        intGbx = 2
        ' Radio group 2 is shown in lbl11, group 1 in lbl12 and group 3 in lbl13, each only when
        ' that group's flag is 1.
        If gudtラジオボックス項目Data(intGbx).mintFlag = 1 Then
            lbl11.Visible = True


            ' The selected type, 1 to 8, chooses which option name follows the group name after
            ' two spaces. Any other type makes the label visible but leaves its layout text
            ' unchanged.
            Select Case gintRbn2_Type
                Case 1
                    lbl11.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm1
                Case 2
                    lbl11.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm2
                Case 3
                    lbl11.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm3
                Case 4
                    lbl11.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm4
                Case 5
                    lbl11.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm5

                Case 6
                    lbl11.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm6
                Case 7
                    lbl11.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm7
                Case 8
                    lbl11.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm8
            End Select
        End If


        ' Same handling for radio group 1, shown in lbl12 with the type from gintRbn1_Type.
        intGbx = 1
        If gudtラジオボックス項目Data(intGbx).mintFlag = 1 Then
            lbl12.Visible = True
            Select Case gintRbn1_Type
                Case 1
                    lbl12.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm1
                Case 2
                    lbl12.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm2
                Case 3
                    lbl12.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm3
                Case 4
                    lbl12.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm4
                Case 5
                    lbl12.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm5
                Case 6
                    lbl12.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm6
                Case 7
                    lbl12.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm7
                Case 8
                    lbl12.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm8
            End Select
        End If

        ' Same handling for radio group 3, shown in lbl13 with the type from gintRbn3_Type.
        intGbx = 3
        If gudtラジオボックス項目Data(intGbx).mintFlag = 1 Then
            lbl13.Visible = True


            Select Case gintRbn3_Type
                Case 1
                    lbl13.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm1
                Case 2
                    lbl13.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm2
                Case 3
                    lbl13.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm3
                Case 4
                    lbl13.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm4
                Case 5
                    lbl13.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm5
                Case 6
                    lbl13.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm6
                Case 7
                    lbl13.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm7
                Case 8
                    lbl13.Text = gudtラジオボックス項目Data(intGbx).mstrGbxNm & Space(2) & _
                                   gudtラジオボックス項目Data(intGbx).mstrchkNm8
            End Select
        End If

        '帳票ヘッダー
        Dim intCtr As Integer = 1

        ' Column headings all come from heading entry 1. Each label takes the matching numbered
        ' name.
        lblH1.Text = gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm1
        lblH2.Text = gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm2
        lblH3.Text = gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm3
        lblH4.Text = gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm4
        lblH5.Text = gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm5
        lblH6.Text = gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm6
        If gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm20 <> Nothing Then
            lblH7.Text = gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm7

        Else
            lblH7.Text = "販売者"
        End If

        lblH8.Text = gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm8
        lblH9.Text = gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm9
        lblH10.Text = gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm10
        lblH11.Text = gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm11
        lblH12.Text = gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm12
        lblH13.Text = gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm13
        lblH14.Text = gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm14
        lblH15.Text = gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm15
        lblH16.Text = gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm16
        lblH17.Text = gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm17
        lblH18.Text = gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm18
        lblH19.Text = gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm19
        ' A VB string compared with Nothing is treated as empty, so both an unset and an empty
        ' heading 20 fall back to 担当者.
        If gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm20 <> Nothing Then
            lblH20.Text = gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm20
        Else
            lblH20.Text = "担当者"
        End If

        lblH21.Text = gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm21
        ' Headings 22 and 23 are trimmed first. A blank or spaces-only value falls back to 免税区分 or
        ' 免税金額.
        If Trim(gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm22) = Nothing Then
            lblH101.Text = "免税区分"
        Else
            lblH101.Text = Trim(gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm22)
        End If
        If Trim(gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm23) = Nothing Then
            lblH102.Text = "免税金額"
        Else
            lblH102.Text = Trim(gudt帳票ヘッダー項目Data(intCtr).mstrHeaderNm23)
        End If

    End Sub

    ''' <summary>
    ''' Prepares the condition work table. Each row holds a caption, a sort position, the From and
    ''' To values, and a flag saying whether the To part is shown.
    ''' </summary>
    Private Sub subdtbTitle_New_Set(ByRef dtbtitle As DataTable)
        'タイトル設定クリア
        dtbtitle.Clear()
        ' The column is named "To", but the code elsewhere writes dtr("TO"). DataColumnCollection
        ' looks names up case-insensitively when no exact match exists, so both spellings reach
        ' this column.
        dtbtitle.Columns.Add("NAME", GetType(System.String))
        dtbtitle.Columns.Add("POSY", GetType(System.Int32))
        dtbtitle.Columns.Add("FROM", GetType(System.String))
        dtbtitle.Columns.Add("To", GetType(System.String))
        dtbtitle.Columns.Add("TOFLAG", GetType(System.Int32))

        '初期設定
        dtbtitle.Columns("NAME").DefaultValue = ""
        ' Defaults let a row that never sets TO or TOFLAG still read back as "" and 0. Sub検索条件設定
        ' then hides that row's To part.
        dtbtitle.Columns("POSY").DefaultValue = 0
        dtbtitle.Columns("FROM").DefaultValue = ""
        dtbtitle.Columns("To").DefaultValue = ""
        dtbtitle.Columns("TOFLAG").DefaultValue = 0

    End Sub

    ''' <summary>
    ''' Adds one row per active print-range condition, taking the caption, position and values from
    ''' the print-range form. intJ is raised once per row added, so it ends as the index of the last
    ''' row.
    ''' </summary>
    Private Sub Sub検索条件格納(ByRef dtbTitle As DataTable, ByRef intJ As Integer)

        ' Categories 1 to 28 are checked in order. Values 24, 25 and 26 have no case, so they
        ' never add a row.
        For intCtr As Integer = 1 To 28
            With gFrmプリント範囲

                Select Case intCtr

                    Case 1  '店舗
                        ' The store condition is listed when its flag is 1 or when a fixed
                        ' processing store is set, meaning any value other than 99999. In the
                        ' fixed case only From is filled, so TO and TOFLAG keep their "" and 0
                        ' defaults.
                        If (.gudt項目Data(intCtr).mintFlag = 1 Or gintIni処理店舗 <> 99999) Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY

                            ' Asterisks are removed from the caption. For example, "*店舗" becomes
                            ' "店舗".
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt店舗From.Text
                            If gintIni処理店舗 = 99999 Then
                                dtr("TO") = gFrmプリント範囲.txt店舗To.Text
                                dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(dtr)
                        End If

                        ' Flags 10 and 11 add a row whose From reads 自由選択 and whose To is hidden.
                        ' A store with flag 10 and a fixed processing store passes both tests and
                        ' adds two rows.
                        If .gudt項目Data(intCtr).mintFlag = 10 Or .gudt項目Data(intCtr).mintFlag = 11 Then

                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = "自由選択"
                            dtr("TO") = ""
                            dtr("TOFLAG") = 0
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 2  '年月
                        ' The year-month condition depends on whether the form's label is visible,
                        ' not on the item flag.
                        If gFrmプリント範囲.lbl年月.Visible = True Then

                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt年月From.Text
                            dtr("TO") = gFrmプリント範囲.txt年月To.Text
                            dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)

                        End If

                    Case 3  '日付
                        If .gudt項目Data(intCtr).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt日付From.Text
                            ' The date's To part is taken only when its To box is visible on the
                            ' form. Otherwise the row keeps the defaults and shows From alone.
                            If gFrmプリント範囲.txt日付To.Visible = True Then
                                dtr("TO") = gFrmプリント範囲.txt日付To.Text
                                dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(dtr)
                        End If

                    ' Categories 4 to 23, 27 and 28 follow one pattern. Flag 1 adds a row with
                    ' that category's From and To text boxes and its To flag.
                    Case 4  '大分類
                        If .gudt項目Data(intCtr).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt大分類From.Text
                            dtr("TO") = gFrmプリント範囲.txt大分類To.Text
                            dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 5  '中分類
                        If .gudt項目Data(intCtr).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt分類From.Text
                            dtr("TO") = gFrmプリント範囲.txt分類To.Text
                            dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 6  '部門
                        If .gudt項目Data(intCtr).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt部門From.Text
                            dtr("TO") = gFrmプリント範囲.txt部門To.Text
                            dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                        ' Departments, suppliers, makers and seasons also accept flags 10 and 11,
                        ' which add the 自由選択 row, just as stores do.
                        If .gudt項目Data(intCtr).mintFlag = 10 Or .gudt項目Data(intCtr).mintFlag = 11 Then

                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = "自由選択"
                            dtr("TO") = ""
                            dtr("TOFLAG") = 0
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 7  '仕入先
                        If .gudt項目Data(intCtr).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt仕入先From.Text
                            dtr("TO") = gFrmプリント範囲.txt仕入先To.Text
                            dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                        If .gudt項目Data(intCtr).mintFlag = 10 Or .gudt項目Data(intCtr).mintFlag = 11 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = "自由選択"
                            dtr("TO") = ""
                            dtr("TOFLAG") = 0
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 8  'メーカー
                        If .gudt項目Data(intCtr).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txtメーカーFrom.Text
                            dtr("TO") = gFrmプリント範囲.txtメーカーTo.Text
                            dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                        If .gudt項目Data(intCtr).mintFlag = 10 Or .gudt項目Data(intCtr).mintFlag = 11 Then

                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = "自由選択"
                            dtr("TO") = ""
                            dtr("TOFLAG") = 0
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 9  '商品
                        If .gudt項目Data(intCtr).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt商品From.Text
                            dtr("TO") = gFrmプリント範囲.txt商品To.Text
                            dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 10  '得意先
                        If .gudt項目Data(intCtr).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt得意先From.Text
                            dtr("TO") = gFrmプリント範囲.txt得意先To.Text
                            dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 11  '担当
                        If .gudt項目Data(intCtr).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt担当者From.Text
                            dtr("TO") = gFrmプリント範囲.txt担当者To.Text
                            dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 12  'クラス
                        If .gudt項目Data(intCtr).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txtクラスFrom.Text
                            dtr("TO") = gFrmプリント範囲.txtクラスTo.Text
                            dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 13  '委託
                        If .gudt項目Data(intCtr).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt委託From.Text
                            dtr("TO") = gFrmプリント範囲.txt委託To.Text
                            dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 14  'レポート
                        If .gudt項目Data(intCtr).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txtレポートFrom.Text
                            dtr("TO") = gFrmプリント範囲.txtレポートTo.Text
                            dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 15  'レジ
                        If .gudt項目Data(intCtr).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txtレジFrom.Text
                            dtr("TO") = gFrmプリント範囲.txtレジTo.Text
                            dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 16 '品番
                        If .gudt項目Data(intCtr).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt品番From.Text
                            dtr("TO") = gFrmプリント範囲.txt品番to.Text
                            dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 17 'カラー
                        If .gudt項目Data(intCtr).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txtカラーFrom.Text
                            dtr("TO") = gFrmプリント範囲.txtカラーTo.Text
                            dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 18 'サイズ

                        If .gudt項目Data(intCtr).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txtサイズFrom.Text
                            dtr("TO") = gFrmプリント範囲.txtサイズTo.Text
                            dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If


                    Case 19 '季節
                        If .gudt項目Data(intCtr).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt季節From.Text
                            dtr("TO") = gFrmプリント範囲.txt季節To.Text
                            dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                        If .gudt項目Data(intCtr).mintFlag = 10 Or .gudt項目Data(intCtr).mintFlag = 11 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = "自由選択"
                            dtr("TO") = ""
                            dtr("TOFLAG") = 0
                            dtbTitle.Rows.Add(dtr)
                        End If


                    Case 20  '年月日
                        If .gudt項目Data(intCtr).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt年月日From.Text
                            dtr("TO") = gFrmプリント範囲.txt年月日To.Text
                            dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 21  '年月日２

                        If .gudt項目Data(intCtr).mintFlag = 1 Then


                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt年月日２From.Text
                            dtr("TO") = gFrmプリント範囲.txt年月日２To.Text
                            dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)

                        End If

                    Case 22  '年月日３

                        If .gudt項目Data(intCtr).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt年月日３From.Text
                            dtr("TO") = gFrmプリント範囲.txt年月日３To.Text
                            dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 23  '年月日４

                        If .gudt項目Data(intCtr).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt年月日４From.Text
                            dtr("TO") = gFrmプリント範囲.txt年月日４To.Text
                            dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If


                    Case 27  '店舗１
                        If .gudt項目Data(intCtr).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txt店舗１From.Text
                            dtr("TO") = gFrmプリント範囲.txt店舗１To.Text
                            dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If

                    Case 28  'テンダ
                        If .gudt項目Data(intCtr).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dim dtr As DataRow
                            dtr = dtbTitle.NewRow
                            dtr("POSY") = .gudt項目Data(intCtr).mintPosY
                            dtr("NAME") = Replace(.gudt項目Data(intCtr).mstrName, "*", "")
                            dtr("FROM") = gFrmプリント範囲.txtテンダーFrom.Text
                            dtr("TO") = gFrmプリント範囲.txtテンダーTo.Text
                            dtr("TOFLAG") = .gudt項目Data(intCtr).mintToTxtFlag
                            dtbTitle.Rows.Add(dtr)
                        End If


                End Select
            End With
        Next

    End Sub

    ''' <summary>
    ''' Copies the sorted condition rows into the ten label sets in the store header. Row 0 goes to
    ''' lbl1 and its parts, row 1 to lbl2, and so on.
    ''' </summary>
    Private Sub Sub検索条件設定(ByVal dtbTitle As DataTable, ByVal intmax As Integer)
        Dim drw As DataRow
        ' With intmax at -1 the loop does not run, so no condition label is made visible.
        For i As Integer = 0 To intmax
            drw = dtbTitle.Rows(i)
            ' Only row indices 0 to 9 have a case. An eleventh condition or later matches no case
            ' and is not printed.
            Select Case i
                Case 0
                    ' A TOFLAG of 1 shows the Kara separator and the To value. Otherwise those two
                    ' stay hidden and only the caption and From value are shown.
                    If CInt(drw("TOFLAG")) = 1 Then
                        lbl1Kara.Visible = True
                        lbl1To.Visible = True
                        lbl1To.Text = drw("TO")
                    End If
                    lbl1.Visible = True
                    lbl1From.Visible = True
                    lbl1.Text = drw("NAME")
                    lbl1From.Text = drw("FROM")

                Case 1
                    If CInt(drw("TOFLAG")) = 1 Then
                        lbl2Kara.Visible = True
                        lbl2To.Visible = True
                        lbl2To.Text = drw("TO")
                    End If
                    lbl2.Visible = True
                    lbl2From.Visible = True
                    lbl2.Text = drw("NAME")
                    lbl2From.Text = drw("FROM")

                Case 2
                    If CInt(drw("TOFLAG")) = 1 Then
                        lbl3Kara.Visible = True
                        lbl3To.Visible = True
                        lbl3To.Text = drw("TO")
                    End If
                    lbl3.Visible = True
                    lbl3From.Visible = True
                    lbl3.Text = drw("NAME")
                    lbl3From.Text = drw("FROM")

                Case 3
                    If CInt(drw("TOFLAG")) = 1 Then
                        lbl4Kara.Visible = True
                        lbl4To.Visible = True
                        lbl4To.Text = drw("TO")
                    End If
                    lbl4.Visible = True
                    lbl4From.Visible = True
                    lbl4.Text = drw("NAME")
                    lbl4From.Text = drw("FROM")

                Case 4
                    If CInt(drw("TOFLAG")) = 1 Then
                        lbl5Kara.Visible = True
                        lbl5To.Visible = True
                        lbl5To.Text = drw("TO")
                    End If
                    lbl5.Visible = True
                    lbl5From.Visible = True
                    lbl5.Text = drw("NAME")
                    lbl5From.Text = drw("FROM")

                Case 5
                    If CInt(drw("TOFLAG")) = 1 Then
                        lbl6Kara.Visible = True
                        lbl6To.Visible = True
                        lbl6To.Text = drw("TO")
                    End If
                    lbl6.Visible = True
                    lbl6From.Visible = True
                    lbl6.Text = drw("NAME")
                    lbl6From.Text = drw("FROM")
                Case 6
                    If CInt(drw("TOFLAG")) = 1 Then
                        lbl7Kara.Visible = True
                        lbl7To.Visible = True
                        lbl7To.Text = drw("TO")
                    End If
                    lbl7.Visible = True
                    lbl7From.Visible = True
                    lbl7.Text = drw("NAME")
                    lbl7From.Text = drw("FROM")
                Case 7

                    If CInt(drw("TOFLAG")) = 1 Then
                        lbl8Kara.Visible = True
                        lbl8To.Visible = True
                        lbl8To.Text = drw("TO")
                    End If
                    lbl8.Visible = True
                    lbl8From.Visible = True
                    lbl8.Text = drw("NAME")
                    lbl8From.Text = drw("FROM")

                Case 8

                    If CInt(drw("TOFLAG")) = 1 Then
                        lbl9Kara.Visible = True
                        lbl9To.Visible = True
                        lbl9To.Text = drw("TO")
                    End If
                    lbl9.Visible = True
                    lbl9From.Visible = True
                    lbl9.Text = drw("NAME")
                    lbl9From.Text = drw("FROM")


                ' The tenth and last label set, used for row index 9.
                Case 9

                    If CInt(drw("TOFLAG")) = 1 Then
                        lbl10Kara.Visible = True
                        lbl10To.Visible = True
                        lbl10To.Text = drw("TO")
                    End If
                    lbl10.Visible = True
                    lbl10From.Visible = True
                    lbl10.Text = drw("NAME")
                    lbl10From.Text = drw("FROM")

            End Select
        Next
    End Sub

#End Region

End Class
