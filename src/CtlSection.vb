' Builds one collapsible group of download and install components from a configuration file and
' keeps a header checkbox in step with them. InitComponents reads the localized titles and walks
' the numbered component URLs. For each one, AddComponent creates a CtlComponent and stacks it
' below the header row. A shared message writer delivers global keys: "UpdateComp" recounts the
' selections and sets the header checkbox under a guard flag, while "CloseAll" and "UpdateLng"
' close the components or swap the title. Expanding or collapsing resizes the control to the
' header height plus the component heights, then asks MyContainer to lay out again. The counters
' and GetSection then report the selected items by installation state.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Public Class CtlSection
    Private Shared ReadOnly Log As log4net.ILog = log4net.LogManager.GetLogger(GetType(CtlSection))
    Private ReadOnly _utilities As TsmUtilities = TsmUtilities.TsmUtilitiesInstance
    ''' <summary>
    ''' Global event channel. It is registered in the constructor and unregistered in Dispose;
    ''' EventMsg brings in the keys handled below, and Send posts events such as ButtonUpdate and
    ''' SectionContainerFocus.
    ''' </summary>
    Private WithEvents _eGlobalEvent As New ClsMsgWriter
    ''' <summary>
    ''' True only while UpdateComp writes the header checkbox, so CheckedChanged does not push that
    ''' computed state back into every component.
    ''' </summary>
    Private _bSectionCheckboxNoEvent As Boolean = False
    ''' <summary>
    ''' Components in display order; a component's index decides its vertical position when it is
    ''' added.
    ''' </summary>
    Private ReadOnly _componentList As New List(Of CtlComponent)
    Private _mCf As ClsIniFileWork

    ''' <summary>
    ''' Titles for LCID 7 and 9 are read once in InitComponents, so UpdateLng can switch language
    ''' without reading the file again.
    ''' </summary>
    Private _sTitle7 As String
    Private _sTitle9 As String
    ''' <summary>
    ''' Header row height, 39 pixels at 100% scaling. The constructor may still reassign it after
    ''' scaling, e.g. a factor of 1.25 gives 48.75, which rounds to 49.
    ''' </summary>
    Private ReadOnly _initialSectionHeight As Integer = 39

    Public Sub New()
        InitializeComponent()
        _initialSectionHeight = Convert.ToInt32(Math.Round(_initialSectionHeight * _utilities.DpiScalingFactor, 0))
        _eGlobalEvent.Register()
        AddHandler SectionExpander.Click, AddressOf SectionExpander_Click
        AddHandler SectionName.Click, AddressOf SectionName_Click
    End Sub

#Region "Events"
    Private Sub _eGlobalEvent_EventMsg(ByVal sender As Object, ByVal e As EventArgsMessage) Handles _eGlobalEvent.EventMsg
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Log.Logger.Log(Nothing, log4net.Core.Level.Trace, "Key: " & e.Key, Nothing)
        If e.Key = "UpdateComp" Then
            Dim cbSelChk As Integer = 0
            Dim cbAvai As Integer = 0
            Dim cbActiv As Integer = 0

            ' One pass tallies the selected, checkable and active components.
            For n As Integer = 0 To _componentList.Count - 1
                If _componentList(n).SelectComp Then
                    cbSelChk += 1
                End If
                If _componentList(n).CheckableComp Then
                    cbAvai += 1
                End If
                If _componentList(n).ActiveComp Then
                    cbActiv += 1
                End If
            Next

            _bSectionCheckboxNoEvent = True
            ' The order matters: zero selections give Unchecked, any selection gives
            ' Indeterminate, and the last test upgrades to Checked when all are selected. Example:
            ' with 3 components, 2 selected stays Indeterminate and 3 selected ends Checked.
            If cbSelChk = 0 Then
                SectionCheckbox.CheckState = CheckState.Unchecked
            End If

            If cbSelChk > 0 Then
                SectionCheckbox.CheckState = CheckState.Indeterminate
            End If
            If cbSelChk = _componentList.Count Then
                SectionCheckbox.CheckState = CheckState.Checked
            End If


            ' With no active component the header checkbox is disabled; within this class only the
            ' EnableCheckBoxes setter enables it again.
            If cbActiv = 0 Then

                    SectionCheckbox.Enabled = False
            End If
            ' The guard is cleared before broadcasting, so later user clicks on the header reach
            ' the components again.
            _bSectionCheckboxNoEvent = False


            ' ButtonUpdate is announced only after the header reflects the new counts.
            _eGlobalEvent.Send("Event", "ButtonUpdate", "", "")

        ElseIf e.Key = "CloseAll" Then
            If _componentList.Count > 0 Then
                For n As Integer = 0 To _componentList.Count - 1
                    _componentList(n).CloseComponent()
                Next
            End If

        ElseIf e.Key = "UpdateLng" Then
            ' LCID 7 shows title_7; 9 and every other value fall back to title_9, e.g. an LCID of
            ' 12 shows _sTitle9.
            Select Case _utilities.Lcid
                Case 7
                    SectionName.Text = _sTitle7

                Case 9
                    SectionName.Text = _sTitle9
                Case Else
                    SectionName.Text = _sTitle9
            End Select
        End If
    End Sub

    Private Sub SectionCtrl_Load(sender As Object, e As EventArgs) Handles Me.Load
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        ' Starts collapsed, then the stored setting decides. The expanded height only includes
        ' components added before Load fires.
        IsSectionClosed = True
        RestoreExpandState()
    End Sub

#Region "Expand/Collapse"
    ''' <summary>
    ''' Hovering or leaving the header parts sends SectionContainerFocus. The expander and title
    ''' also take focus and show a hand cursor while hovered.
    ''' </summary>
    Private Sub TableLayout_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TableLayout.MouseEnter
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
    End Sub

    Private Sub SectionExpander_MouseEnter(sender As Object, e As EventArgs) Handles SectionExpander.MouseEnter
        SectionExpander.Cursor = Cursors.Hand
        SectionExpander.Focus()
    End Sub

    Private Sub SectionExpander_MouseLeave(sender As Object, e As EventArgs) Handles SectionExpander.MouseLeave
        SectionExpander.Cursor = Cursors.Default
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
    End Sub

    Private Sub SectionName_MouseEnter(sender As Object, e As EventArgs) Handles SectionName.MouseEnter
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
        SectionName.Cursor = Cursors.Hand
        SectionName.Focus()
    End Sub

    Private Sub SectionName_MouseLeave(sender As Object, e As EventArgs) Handles SectionName.MouseLeave
        SectionName.Cursor = Cursors.Default
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
    End Sub
#End Region

    Private Sub SectionCheckbox_CheckedChanged(sender As Object, e As EventArgs) Handles SectionCheckbox.CheckedChanged
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        ' A user click copies Checked to every component. Indeterminate is only set under the
        ' guard, so that state never reaches this loop.
        If (Not _bSectionCheckboxNoEvent) Then
            For n As Integer = 0 To _componentList.Count - 1
                _componentList(n).SelectComp = SectionCheckbox.Checked
            Next
        End If
    End Sub

    Private Sub SectionCheckbox_MouseEnter(sender As Object, e As EventArgs) Handles SectionCheckbox.MouseEnter
        SectionCheckbox.Focus()
    End Sub

    Private Sub SectionCheckbox_MouseLeave(sender As Object, e As EventArgs) Handles SectionCheckbox.MouseLeave
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
    End Sub

#End Region


#Region "Control Properties and Functions"

    ''' <summary>
    ''' Parent container. SwitchExpanded and RestoreExpandState call it without a null check, so it
    ''' must be set before Load; SectionExpand checks it for Nothing.
    ''' </summary>
    Public Property MyContainer As CtlSectionContainer

    ''' <summary>
    ''' True while only the header row is shown.
    ''' </summary>
    Public Property IsSectionClosed As Boolean

    ''' <summary>
    ''' Getting reads only the header checkbox; setting applies the value to the header and to each
    ''' component's checkbox.
    ''' </summary>
    Public Property EnableCheckBoxes As Boolean
        Get
            Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
            Return SectionCheckbox.Enabled
        End Get

        Set(value As Boolean)
            Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
            SectionCheckbox.Enabled = value
            For n As Integer = 0 To _componentList.Count - 1
                _componentList(n).EnableCheckBox = value
            Next
        End Set
      
    End Property
#Region "Section Collapse/expand"
    Public Sub SwitchExpanded()
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        ' Toggles the state. The expanded height is the header plus the sum of the component
        ' heights, e.g. 39 + 3 × 30 = 129.
        If IsSectionClosed Then
            SectionExpander.Image = My.Resources.Minus
            IsSectionClosed = False
            Height = _initialSectionHeight + CompHeight()
        Else
            SectionExpander.Image = My.Resources.Plus
            IsSectionClosed = True
            Height = _initialSectionHeight
        End If
        MyContainer.SectionExpand()
    End Sub

    Public Sub RestoreExpandState()
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        ' The setting key is "Section " plus the displayed title, so the key depends on the title
        ' of the language currently shown.
        If _utilities.MySettings("Section " & SectionName.Text) Then
            SectionExpander.Image = My.Resources.Minus
            IsSectionClosed = False
            Height = _initialSectionHeight + CompHeight()
        Else
            SectionExpander.Image = My.Resources.Plus
            IsSectionClosed = True
            Height = _initialSectionHeight
        End If
        MyContainer.SectionExpand()
    End Sub
#End Region

#Region "Component functions public"
    ''' <summary>
    ''' Keeps controlFile for later reads. It returns False if any component fails to initialize,
    ''' but it still goes on adding the rest.
    ''' </summary>
    Public Function InitComponents(ByRef controlFile As ClsIniFileWork, ByVal sectionId As String) As Boolean
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Dim sTmp As String
        Dim sTmpUrl As String
        Dim sTmpFile As String
        Dim answer As Boolean = True

        _mCf = controlFile

        'Store section titles in variables. This can be used to switch the language
        _sTitle7 = _mCf.ReadValue(sectionId, "title_7")
        _sTitle9 = _mCf.ReadValue(sectionId, "title_9")

        'Store the title of the opened section into label
        SectionName.Text = _mCf.ReadValue(sectionId, "title_" & _utilities.Lcid)

        'STEP_1:
        'Using the 'for' loop, get all the 'UrlComponent_i' from the CfgFile. 
        'Once obtained, get the sTmpFile name from the URL and build its path in the Config folder
        'At the end open that file and add the new component

        For n As Integer = 1 To 100
            ' Reads UrlComponent_1 upward and stops at the first empty value, so a gap hides every
            ' later entry; at most 100 entries are read.
            sTmpUrl = _mCf.ReadValue(sectionId, "UrlComponent_" & n)

            If sTmpUrl = "" Then
                Exit For
            End If

            ' Only the file name of the URL is used, looked up in the local config folder; the
            ' URL's path part becomes the component path.
            sTmpFile = _utilities.GetNameFromUrl(sTmpUrl)
            sTmp = _utilities.ConfigFilesPath & "\" & sTmpFile

            Dim ivf = New ClsIniFileWork With {
                .Path = sTmp
            }

            If Not AddComponent(ivf, _utilities.GetPathFromUrl(sTmpUrl)) Then
                answer = False
            End If
        Next
        Return answer
    End Function

    Public Sub DestroyComponents()
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        If _componentList.Count > 0 Then
            ' Walks backwards, removing each component from Controls, then empties the list.
            For n As Integer = _componentList.Count - 1 To 0 Step -1
                _componentList(n).Dispose()
                Controls.Remove(_componentList(n))
                _componentList(n).Dispose()
                _componentList(n) = Nothing
            Next
            _componentList.Clear()
        End If
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' A component is kept only if Init succeeds; otherwise it is dropped and False is returned.
    ''' </summary>
    Private Function AddComponent(ByVal verFile As ClsIniFileWork, ByVal sComponentPath As String) As Boolean
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Dim answer As Boolean = False
        Dim newComp As New CtlComponent
        If newComp.Init(verFile, sComponentPath) Then
            newComp.TabIndex = 0
            newComp.MyContainer = Me
            newComp.RestoreComponentState()
            Controls.Add(newComp)

            Dim prodName As String = verFile.ReadValue("Main", "product")
            ' List membership is keyed on the product value from the Main section matched against
            ' ComponentNameLabel, so a component matching one already in the list is not added to
            ' the list again.
            If Not _componentList.Exists(Function(x) x.ComponentNameLabel.Equals(prodName)) Then

                _componentList.Add(newComp)
            End If
            answer = True
            ' Stacks the new component under the header by list position, e.g. header 39, height
            ' 30, third entry gives 39 + 2 × 30 = 99.
            newComp.Top = _initialSectionHeight + (_componentList.Count - 1) * newComp.Height
            newComp.Width = Width
            ' Anchored left and right, so the component follows the section's width when it
            ' resizes.
            newComp.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        End If
        Return answer
    End Function

    Public Sub SectionExpand()
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        ' An empty list leaves the height and the container untouched.
        If _componentList.Count = 0 Then
            Return
        End If

        ' The first component keeps its Top; each later one is placed directly under its
        ' predecessor. Failures are logged and the loop continues.
        For n = 1 To _componentList.Count - 1
            Try
                _componentList(n).Top = _componentList(n - 1).Top + (_componentList(n - 1).Height)
            Catch ex As Exception
                Log.Error("componentList(n).Top = componentList(n - 1).Top + (componentList(n - 1).Height)")
                Log.Error(ex.ToString)
            End Try
        Next

        Try
            ' The section height becomes the bottom edge of the last component.
            Me.Height = _componentList(_componentList.Count - 1).Top + _componentList(_componentList.Count - 1).Height
        Catch ex As Exception
            Log.Error("Me.Height = componentList(componentList.Count - 1).Top + componentList(componentList.Count - 1).Height")
            Log.Error(ex.ToString)
        End Try

        MyContainer?.SectionExpand()

    End Sub

#Region "Counters"
    'Get the actual number of either Downloadable or Installable components in current section
    'Returns the number of either Downloadable or Installable components
    Public Function GetDwlItems() As Integer
        ' Counts selected components that still need downloading: either not loaded, or downloaded
        ' but not unzipped.
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Dim TmpCnt As Integer = 0

        For vv As Integer = 0 To _componentList.Count - 1
            If ((_componentList(vv).GetCompState = RegElement.InstallationState.FileNotLoaded Or _componentList(vv).GetCompState = RegElement.InstallationState.FileDownloadedButNotUnZipped) And _componentList(vv).SelectComp) Then
                TmpCnt += 1
            End If
        Next
        Return TmpCnt
    End Function

    Public Function GetInstItems() As Integer
        ' Counts selected components that are unzipped but not yet installed.
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Dim tmpCnt As Integer = 0
        For vv As Integer = 0 To _componentList.Count - 1
            If _componentList(vv).GetCompState = RegElement.InstallationState.FileUnzippedButNotInstalled And _componentList(vv).SelectComp Then
                tmpCnt += 1
            End If
        Next
        Return tmpCnt
    End Function
#End Region

#Region "Collapse/expand support functions"

    Private Function CompHeight() As Integer
        ' Sum of the component heights; 0 when the list is empty.
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Dim TmpHgt As Integer

        For n As Integer = 0 To _componentList.Count - 1
            TmpHgt += _componentList(n).Height
        Next
        Return TmpHgt
    End Function

#End Region

#Region "Support functions Regenerate and InstallApp"
    ''' <summary>
    ''' sType chooses the filter. DWL and INST match the counters and also store each hit's encoded
    ''' data in settings under its Filename. INSTDD ignores selection and takes unzipped
    ''' DeviceDescription items. ISINSTALL takes Application items with an InstallationDate above 0
    ''' and stores nothing. Any other sType gives an empty list.
    ''' </summary>
    Public Function GetSection(sType As String) As List(Of RegElement)
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Dim ele As RegElement
        Dim tmpList As New List(Of RegElement)

        For tmpCnt As Integer = 0 To _componentList.Count - 1
            ele = _componentList(tmpCnt).GetComp
            Select Case sType
                Case "DWL"
                    If ((ele.SetState() = RegElement.InstallationState.FileNotLoaded Or ele.SetState() = RegElement.InstallationState.FileDownloadedButNotUnZipped) And _componentList(tmpCnt).SelectComp) Then
                        tmpList.Add(ele)
                        _utilities.MySettings.ItemIntData(ele.Filename) = ele.EncodeCellDataForRegister()
                    End If
                Case "INST"
                    If ele.SetState() = RegElement.InstallationState.FileUnzippedButNotInstalled And _componentList(tmpCnt).SelectComp Then
                        tmpList.Add(ele)
                        _utilities.MySettings.ItemIntData(ele.Filename) = ele.EncodeCellDataForRegister()
                    End If
                Case "INSTDD"
                    If ele.SetState() = RegElement.InstallationState.FileUnzippedButNotInstalled Then
                        If ele.InstallationType = "DeviceDescription" Then
                            tmpList.Add(ele)
                            _utilities.MySettings.ItemIntData(ele.Filename) = ele.EncodeCellDataForRegister()
                        End If
                    End If
                Case "ISINSTALL"
                    If ele.InstallationType = "Application" And ele.InstallationDate > 0 Then
                        tmpList.Add(ele)
                    End If
            End Select

        Next

        Return tmpList
    End Function
#End Region

    Public Function GetMemSize() As Single
        ' Sums GetMemSize over every component in the list; no selection test is applied at this
        ' level.
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Dim Size As Single = 0

        For n As Integer = 0 To _componentList.Count - 1
            Size += _componentList(n).GetMemSize()
        Next
        Return Size
    End Function

    'returns number of components to be selected fo download
    Public Function GetComponentCnt() As Integer
        ' Counts selected components whatever their installation state.
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Dim cnt As Integer = 0
        For n As Integer = 0 To _componentList.Count - 1
            If _componentList(n).SelectComp Then
                cnt += 1
            End If
        Next
        Return cnt
    End Function

    Public Function GetNameAndSizeOfSelectedItems() As List(Of Tuple(Of String, Long))
        ' Adds one entry per component, selected or not, exactly as NameAndSizeIfSelected returns
        ' it.
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Dim totalList As New List(Of Tuple(Of String, Long))
        For n As Integer = 0 To _componentList.Count - 1
            totalList.Add(_componentList(n).NameAndSizeIfSelected)
        Next
        Return totalList
    End Function

    Public Function GetComponentTitle(filename As String) As String
        ' Returns the title of the first component whose Filename matches, or an empty string if
        ' none does.
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        For n As Integer = 0 To _componentList.Count - 1
            If _componentList(n).GetComp.Filename = filename Then
                Return _componentList(n).Title
            End If
        Next

        Return ""
    End Function
    Public Sub DisableCheckbox(component As RegElement)
        ' Unchecks the checkbox of every component whose Filename equals that of the given
        ' element.
        For i As Integer = 0 To _componentList.Count - 1
            If _componentList(i).GetComp.Filename.Equals(component.Filename) Then
                _componentList(i).SelectCheckbox.Checked = False
            End If
        Next
    End Sub


    ''' <summary>
    ''' A click on the expander or the section name opens or closes the section and keeps the
    ''' state in the settings for the next start.
    ''' </summary>
    Private Sub SectionExpander_Click(sender As Object, e As EventArgs)
        SwitchExpanded()
        _utilities.MySettings("Section " & SectionName.Text) = Not IsSectionClosed
        _eGlobalEvent.Send("Event", "SectionContainerFocus", "", "")
    End Sub

    Private Sub SectionName_Click(sender As Object, e As EventArgs)
        SectionExpander_Click(sender, e)
    End Sub
End Class
