' The version history of one component: a row per version section of its component file
' (every section but Main and install), with version, date, size and file. SetIni fills it and
' sizes the list to its rows; Size_Changed tells the component row when the height has changed.
Public Class CtlVersionHist
    Inherits UserControl

    Private ReadOnly _utilities As TsmUtilities = TsmUtilities.TsmUtilitiesInstance
    Private ReadOnly _list As New ListView

    Public Event Size_Changed(sender As Object, e As EventArgs)

    Public Sub New()
        _list.View = View.Details
        _list.FullRowSelect = True
        _list.HeaderStyle = ColumnHeaderStyle.Nonclickable
        _list.Dock = DockStyle.Fill
        _list.Columns.Add("Version", 90)
        _list.Columns.Add("Date", 90)
        _list.Columns.Add("Size", 90)
        _list.Columns.Add("File", 250)
        AddHandler _list.MouseEnter, Sub(sender, e) OnMouseEnter(e)
        Controls.Add(_list)
    End Sub

    Public Sub SetIni(iniPath As String)
        Dim versionFile As New ClsIniFileWork With {.Path = iniPath}
        _list.Items.Clear()
        If File.Exists(iniPath) Then
            For Each line As String In File.ReadAllLines(iniPath)
                Dim section As String = line.Trim()
                If Not (section.StartsWith("[") AndAlso section.EndsWith("]")) Then Continue For
                section = section.Substring(1, section.Length - 2)
                If section.Equals("Main", StringComparison.OrdinalIgnoreCase) OrElse
                   section.Equals("install", StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim sizeText As String = versionFile.ReadValue(section, "Size")
                Dim item As New ListViewItem(versionFile.ReadValue(section, "Version", section))
                item.SubItems.Add(versionFile.ReadValue(section, "Date"))
                item.SubItems.Add(If(sizeText.Contains(","), sizeText & " MB", sizeText))
                item.SubItems.Add(versionFile.ReadValue(section, "File"))
                _list.Items.Add(item)
            Next
        End If
        Dim newHeight As Integer = Convert.ToInt32((24 + 18 * Math.Max(_list.Items.Count, 1)) * _utilities.DpiScalingFactor)
        If newHeight <> Height Then
            Height = newHeight
            RaiseEvent Size_Changed(Me, EventArgs.Empty)
        End If
    End Sub

End Class
