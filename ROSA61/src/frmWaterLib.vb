Partial Public Class frmWaterLib

    ''' <summary>
    ''' Lets the user pick a saved water analysis from the WaterLibrary folder under the startup
    ''' path, or give a name to save one there. On load it reads cWaterProfile.bHasValues to choose
    ''' between save mode and load mode. The save button fills the shared profile before opening the
    ''' form. In save mode OK checks the name, asks before replacing an existing file and calls
    ''' SaveWater. In load mode it calls LoadWater, which sets bHasValues for the caller. XmlConvert
    ''' writes and reads the numbers in invariant format, so a file reads back the same under any
    ''' culture.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' True when the caller filled cWaterProfile before opening the form, which is how the save
    ''' button opens it; the load button opens it with bHasValues False.
    ''' </summary>
    Private bSave As Boolean

    Private Sub frmWaterLib_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sFile As String

        ' The mode is fixed here for the life of the form, and the name box can only be edited
        ' when saving.
        bSave = cWaterProfile.bHasValues
        txtName.Enabled = bSave
        If bSave Then btnOK.Text = "Save" Else btnOK.Text = "Load"
        ' Each entry is a file name without its extension, so Well.xml is listed as Well, the same
        ' name WaterFile turns back into a path.
        For Each sFile In System.IO.Directory.GetFiles(System.IO.Path.Combine(Application.StartupPath, "WaterLibrary"), "*.xml")
            lstWaters.Items.Add(System.IO.Path.GetFileNameWithoutExtension(sFile))
        Next
    End Sub

    Private Sub lstWaters_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstWaters.SelectedIndexChanged
        ' Choosing an entry copies its name into the box, so in save mode picking an existing
        ' water targets that file and leads to the replace prompt.
        txtName.Text = lstWaters.Text
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim sName As String = Trim(txtName.Text)

        If bSave Then
            ' Rejects an empty or blank name and the characters Windows forbids in file names, so
            ' the name cannot hold a path separator.
            If sName = "" Or sName.IndexOfAny("\/:*?""<>|".ToCharArray) >= 0 Then
                MessageBox.Show("Enter a name without \ / : * ? "" < > |", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            If System.IO.File.Exists(WaterFile(sName)) Then
                ' Answering No returns without writing anything and leaves the form open for
                ' another name.
                If MessageBox.Show("Replace the saved water '" & sName & "'?", Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub
            End If
            SaveWater(sName)
        Else
            ' In load mode, OK with nothing selected does nothing and the form stays open.
            If lstWaters.SelectedIndex < 0 Then Exit Sub
            LoadWater(lstWaters.Text)
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' A profile handed in for saving is cleared on every close, so the next load does not open
    ''' as a save.
    ''' </summary>
    Private Sub frmWaterLib_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If bSave Then cWaterProfile.Clear()
    End Sub

    Private Shared Function WaterFile(ByVal sName As String) As String
        ' For example, a startup path of C:\App and the name Well give
        ' C:\App\WaterLibrary\Well.xml.
        Return System.IO.Path.Combine(Application.StartupPath, "WaterLibrary", sName & ".xml")
    End Function

    ''' <summary>
    ''' Writes cWaterProfile to WaterLibrary\name.xml: one element per value, in invariant format.
    ''' </summary>
    Public Shared Sub SaveWater(ByVal sName As String)
        ' Creating the writer creates or truncates the file at once, before any value is written.
        Dim oWriter As New System.Xml.XmlTextWriter(WaterFile(sName), System.Text.Encoding.UTF8)

        ' The name is kept both in the profile and in the Name element, which LoadWater reads
        ' back.
        cWaterProfile.sName = sName
        oWriter.Formatting = System.Xml.Formatting.Indented
        oWriter.WriteStartElement("WaterProfile")
        oWriter.WriteElementString("Name", sName)
        PutValue(oWriter, "NH4", cWaterProfile.dNH4)
        PutValue(oWriter, "K", cWaterProfile.dK)
        PutValue(oWriter, "Na", cWaterProfile.dNa)
        PutValue(oWriter, "Mg", cWaterProfile.dMg)
        PutValue(oWriter, "Ca", cWaterProfile.dCa)
        PutValue(oWriter, "Sr", cWaterProfile.dSr)
        PutValue(oWriter, "Ba", cWaterProfile.dBa)
        PutValue(oWriter, "CO3", cWaterProfile.dCO3)
        PutValue(oWriter, "HCO3", cWaterProfile.dHCO3)
        PutValue(oWriter, "NO3", cWaterProfile.dNO3)
        PutValue(oWriter, "Cl", cWaterProfile.dCl)
        PutValue(oWriter, "F", cWaterProfile.dF)
        PutValue(oWriter, "SO4", cWaterProfile.dSO4)
        PutValue(oWriter, "SiO2", cWaterProfile.dSiO2)
        PutValue(oWriter, "H3BO3", cWaterProfile.dH3BO3)
        PutValue(oWriter, "pH", cWaterProfile.dPh)
        PutValue(oWriter, "TempC", cWaterProfile.dTempC)
        PutValue(oWriter, "TempF", cWaterProfile.dTempF)
        oWriter.WriteEndElement()
        oWriter.Close()
    End Sub

    ''' <summary>
    ''' Reads WaterLibrary\name.xml into cWaterProfile and sets bHasValues, which the caller checks.
    ''' </summary>
    Public Shared Sub LoadWater(ByVal sName As String)
        Dim oDoc As New System.Xml.XmlDocument

        oDoc.Load(WaterFile(sName))
        ' Every element that is read must exist in the file, because InnerText is taken directly
        ' from the node SelectSingleNode returns.
        cWaterProfile.sName = oDoc.SelectSingleNode("/WaterProfile/Name").InnerText
        cWaterProfile.dNH4 = GetValue(oDoc, "NH4")
        cWaterProfile.dK = GetValue(oDoc, "K")
        cWaterProfile.dNa = GetValue(oDoc, "Na")
        cWaterProfile.dMg = GetValue(oDoc, "Mg")
        cWaterProfile.dCa = GetValue(oDoc, "Ca")
        cWaterProfile.dSr = GetValue(oDoc, "Sr")
        cWaterProfile.dBa = GetValue(oDoc, "Ba")
        cWaterProfile.dCO3 = GetValue(oDoc, "CO3")
        cWaterProfile.dHCO3 = GetValue(oDoc, "HCO3")
        cWaterProfile.dNO3 = GetValue(oDoc, "NO3")
        cWaterProfile.dCl = GetValue(oDoc, "Cl")
        cWaterProfile.dF = GetValue(oDoc, "F")
        cWaterProfile.dSO4 = GetValue(oDoc, "SO4")
        cWaterProfile.dSiO2 = GetValue(oDoc, "SiO2")
        cWaterProfile.dH3BO3 = GetValue(oDoc, "H3BO3")
        cWaterProfile.dPh = GetValue(oDoc, "pH")
        cWaterProfile.dTempC = GetValue(oDoc, "TempC")
        cWaterProfile.dTempF = GetValue(oDoc, "TempF")
        ' This is set last, so the flag turns True only after every value has been read and
        ' parsed.
        cWaterProfile.bHasValues = True
    End Sub

    Private Shared Sub PutValue(ByVal oWriter As System.Xml.XmlTextWriter, ByVal sTag As String, ByVal dValue As Double)
        ' A value of 7.5 is written as "7.5" even where the culture uses a decimal comma, and
        ' GetValue reads it back the same way.
        oWriter.WriteElementString(sTag, System.Xml.XmlConvert.ToString(dValue))
    End Sub

    Private Shared Function GetValue(ByVal oDoc As System.Xml.XmlDocument, ByVal sTag As String) As Double
        Return System.Xml.XmlConvert.ToDouble(oDoc.SelectSingleNode("/WaterProfile/" & sTag).InnerText)
    End Function
End Class
