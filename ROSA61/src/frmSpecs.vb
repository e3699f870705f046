Imports System.Resources
Imports System.Globalization

Public Class frmSpecs

   Sub New(ByVal sProd As String, ByVal sProdList() As String)

      MyBase.New()

      'This call is required by the Windows Form Designer.
      InitializeComponent()

      sProduct = sProd
      sProductList = sProdList
      'Add any initialization after the InitializeComponent() call
   End Sub

#Region " Class level variables "

   Private sProduct As String
   Private sProductList() As String
   Private nRows As Short

#End Region
#Region " Control event procedures "

   Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

      'Close the form
      Me.Close()

   End Sub

   Private Sub frmSpecs_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

      'Call to load the data into the table
      Me.LoadTable()

      'show the table in the form with the specs for the product selected
      Dim nIndex As Short
      Dim sProdName As String

      ' nRows must be set by LoadTable before this loop runs.
      For nIndex = 0 To nRows
         sProdName = grdProd.Item(nIndex, 0)
         If sProdName = sProduct Then
            ' Only the first row whose name matches is selected.
            grdProd.SelectedRows.Add(nIndex)
            Exit For
         End If
      Next

   End Sub
#End Region
#Region " Event procedures "

   ''' -----------------------------------------------------------------------------
   ''' <summary>
   ''' Event procedure to load the product specs data
   ''' </summary>
   ''' -----------------------------------------------------------------------------
   Private Sub LoadTable()
      Dim oProdTable As New clsProductTable
      Dim nRow As Short
      Dim sSpecs(9) As String
      Dim sThisSpec As String
      Dim i, nOffset As Short
      Dim arrSpec() As Short
      Dim myManager As ResourceManager
      Dim fontBase As Font
      Dim newStyle As C1.Win.C1TrueDBGrid.Style
      ' Any error, including more than ten fields in one spec, shows a message and leaves the grid
      ' partly set up.
      On Error GoTo InitProdTableError
      'help localization
      myManager = New ResourceManager("ROSA61.Strings", Me.GetType().Assembly)
      ReDim arrSpec(sProductList.GetUpperBound(0))
      ' nRows is the upper bound, not the count, so loops run 0 To nRows inclusive: five products
      ' give nRows = 4.
      nRows = sProductList.GetUpperBound(0)

      For nRow = 0 To nRows
         sThisSpec = goRosa.getProdSpec(sProductList(nRow))

         Array.Clear(sSpecs, 0, sSpecs.Length)
         i = 0
         nOffset = sThisSpec.IndexOf(";")

         ' Fields are taken up to each ";" and text after the last ";" is dropped, so "A;B;"
         ' yields A and B while "A;B" yields only A. An empty field stops the scan early. Slots
         ' not refilled are left empty.
         Do While nOffset > 0
            sSpecs(i) = sThisSpec.Substring(0, nOffset)
            sThisSpec = sThisSpec.Substring(nOffset + 1)
            i = i + 1
            nOffset = sThisSpec.IndexOf(";")
         Loop

         ' Spec fields 4, 5 and 9 are not shown. The order here fixes the column indexes used for
         ' widths and captions below.
         oProdTable.AddRow(sProductList(nRow), sSpecs(0), sSpecs(1), sSpecs(2), sSpecs(3), sSpecs(6), sSpecs(7), sSpecs(8))
      Next nRow

      grdProd.DataSource = oProdTable.ProductTable

      grdProd.Splits(0).DisplayColumns(0).Width = 120
      grdProd.Splits(0).DisplayColumns(1).Width = 80
      grdProd.Splits(0).DisplayColumns(2).Width = 80
      grdProd.Splits(0).DisplayColumns(3).Width = 80
      grdProd.Splits(0).DisplayColumns(4).Width = 70
      grdProd.Splits(0).DisplayColumns(5).Width = 80
      grdProd.Splits(0).DisplayColumns(6).Width = 50
      grdProd.Splits(0).DisplayColumns(7).Width = 78
      ' Only the exact culture name "zh-CN" gets translated captions. Other cultures keep the
      ' table's own column names.
      If CultureInfo.CurrentCulture.Name = "zh-CN" Then
         grdProd.Columns(0).Caption = myManager.GetString("spec_Element")
         grdProd.Columns(1).Caption = myManager.GetString("spec_ActiveArea")
         grdProd.Columns(2).Caption = myManager.GetString("spec_Pressure")
         grdProd.Columns(3).Caption = myManager.GetString("spec_Flow")
         grdProd.Columns(4).Caption = myManager.GetString("spec_Rejection")
         grdProd.Columns(5).Caption = myManager.GetString("spec_Conc")
         grdProd.Columns(6).Caption = myManager.GetString("spec_Salt")
         grdProd.Columns(7).Caption = myManager.GetString("spec_Rec")
      End If
      newStyle = New C1.Win.C1TrueDBGrid.Style()
      fontBase = New Font("Microsoft Sans Serif", 9)
      newStyle.Font = fontBase
      grdProd.AddCellStyle(C1.Win.C1TrueDBGrid.CellStyleFlag.AllCells, newStyle)

      grdProd.EmptyRows = False

      grdProd.ExtendRightColumn = True
      grdProd.RowHeight = 19
      grdProd.Update()
      Exit Sub
InitProdTableError:
      MessageBox.Show(Err.Description, "frmSpecs.LoadTable", MessageBoxButtons.OK, MessageBoxIcon.Error)

   End Sub

#End Region

End Class
