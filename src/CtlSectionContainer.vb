' Builds a vertical stack of section controls from the keys Section_1, Section_2 and so on in the
' main group of a control file, and adds up counts, sizes, names and titles across those sections.
' It listens to a shared message writer, which it registers on Load and unregisters in Dispose.
' Through that writer it turns the download and install buttons on or off, saves and restores the
' scroll position, and stops building sections once a priority component is reported. Call
' InitSections to build the stack and DestroySections to tear it down before building again. Each
' scroll or wheel event writes the scroll distance to the settings, and RestoreScrollbar reads it
' back.
Imports SolmeFen.ClsMsgWriter
Imports SolmeFen.RegElement


Public Class CtlSectionContainer


    Private Shared ReadOnly Log As log4net.ILog = log4net.LogManager.GetLogger(GetType(CtlSectionContainer))

    Private ReadOnly _utilities As TsmUtilities = TsmUtilities.TsmUtilitiesInstance
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below bind ScrollMsg and EventMsg to this
    ''' instance. Messages arrive only after Register is called in the Load handler.
    ''' </summary>
    Private WithEvents _eGlobalEvent As New ClsMsgWriter()

    Private _iniFileWorkControl As ClsIniFileWork
    Private ReadOnly _sectionList As New List(Of CtlSection)
    Private _mEnableCheckBoxes As Boolean
    ''' <summary>
    ''' Set only by a PrioCompFound message and never reset here. Once it is True, InitSections
    ''' stops adding sections.
    ''' </summary>
    Private _priorityComponentFound As Boolean = False
    ''' <summary>
    ''' Holds AutoScrollPosition.Y, which is zero or negative when scrolled. RestoreValue negates it
    ''' because the setter takes a positive distance.
    ''' </summary>
    Private _autoScrollPositionY As Integer = 0


    Public Sub New()
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        InitializeComponent()
    End Sub

    Private Sub _eGlobalEvent_ScrollMsg(sender As System.Object, e As EventArgsMessage) Handles _eGlobalEvent.ScrollMsg
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Log.Logger.Log(Nothing, log4net.Core.Level.Trace, "Key: " & e.Key, Nothing)

        If e.Key = "SaveValue" Then
            ' Scrolled 120 pixels down, this stores -120. RestoreValue then sets 120, which
            ' scrolls back to the same place.
            _autoScrollPositionY = Me.AutoScrollPosition.Y
        ElseIf e.Key = "RestoreValue" Then
            Me.AutoScrollPosition = New Point(Me.AutoScrollPosition.X, _autoScrollPositionY * (-1))
        End If

    End Sub

    Private Sub _eGlobalEvent_EventMsg(sender As System.Object, e As EventArgsMessage) Handles _eGlobalEvent.EventMsg
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Log.Logger.Log(Nothing, log4net.Core.Level.Trace, "Key: " & e.Key, Nothing)

        If e.Key = "ButtonUpdate" Then
            ' dwlItems counts the items from GetDwlItems and drives ButDl, instItems those from
            ' GetInstItems, which drive ButInst.
            Dim dwlItems As Integer = 0
            Dim instItems As Integer = 0
            For i As Integer = 0 To _sectionList.Count - 1
                dwlItems += _sectionList(i).GetDwlItems()
                instItems += _sectionList(i).GetInstItems()
            Next
            If dwlItems > 0 Then
                ' When the count is positive but ScanStartPossible is False, nothing is sent, so
                ' the button keeps its previous state.
                If _utilities.ScanStartPossible Then _eGlobalEvent.Send("Action", "ButDl.Enable", "", "")
            Else
                _eGlobalEvent.Send("Action", "ButDl.Disable", "", "")
            End If
            If instItems > 0 Then
                If _utilities.ScanStartPossible Then _eGlobalEvent.Send("Action", "ButInst.Enable", "", "")
            Else
                _eGlobalEvent.Send("Action", "ButInst.Disable", "", "")
            End If

        ElseIf e.Key = "SetscrollPos" Then
            ' Stays 0 when StringValue1 is not a number, so a bad value scrolls to the top. A
            ' positive value scrolls down.
            Dim pos As Integer = 0
            Try
                pos = Convert.ToInt32(e.StringValue1)
            Catch ex As Exception
                Log.Warn("Convert.ToInt32(e.StringValue1) failed :" & ex.ToString)
            End Try
            Me.AutoScrollPosition = New Point(Me.AutoScrollPosition.X, pos)
        ElseIf e.Key = "PrioCompFound" Then
            _priorityComponentFound = True
        End If

    End Sub

    Private Sub CtlSectionContainer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        _eGlobalEvent.Register()
    End Sub

    Private Sub CtlSectionContainer_Scroll(sender As Object, e As ScrollEventArgs) Handles MyBase.Scroll
        ' Negates the zero-or-negative ScrollPosY, so the setting holds a positive distance. For
        ' example, a position of -200 stores 200, which RestoreScrollbar can pass straight back to
        ' the ScrollPosY setter.
        _utilities.MySettings.ItemIntData("ScrollbarPosition") = 0 - ScrollPosY
    End Sub

    Private Sub CtlSectionContainer_MouseWheel(sender As Object, e As MouseEventArgs) Handles MyBase.MouseWheel
        _utilities.MySettings.ItemIntData("ScrollbarPosition") = 0 - ScrollPosY
    End Sub


    ''' <summary>
    '''  get the scroll postion of the sectioncontainer in Y direction.
    '''  Set possitive y-value to move the scroll bar down.
    ''' </summary>
    ''' <returns></returns>
    Public Property ScrollPosY As Integer
        Get
            Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
            ' The getter returns zero or a negative number, while the setter takes a positive one,
            ' so read and write use opposite signs.
            Return Me.AutoScrollPosition.Y
        End Get
        Set(value As Integer)
            Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
            Me.AutoScrollPosition = New Point(Me.AutoScrollPosition.X, value)
        End Set
    End Property

    ''' <summary>
    '''   sets the body checkbox status of all components to Enabled/disabled regardless of priority
    ''' </summary>
    ''' <returns></returns>
    Public Property EnableCheckBoxes As Boolean
        Get
            Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
            Return _mEnableCheckBoxes
        End Get
        Set(value As Boolean)
            Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
            ' The value is pushed only to the sections that exist now, so sections added later do
            ' not receive it from here.
            _mEnableCheckBoxes = value
            For i As Integer = 0 To _sectionList.Count - 1
                _sectionList(i).EnableCheckBoxes = value
            Next
        End Set
    End Property

    ''' <summary>
    ''' Returns a tuple List of (WizardFilename and Size) of all selected components from all sections
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property GetNameAndSizeOfSelectedItems() As List(Of Tuple(Of String, Long))
        Get
            Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
            ' Concatenated in section order. Unlike GetSections, entries that appear in several
            ' sections are not removed.
            Dim tmpTupleList As New List(Of Tuple(Of String, Long))
            For i As Integer = 0 To _sectionList.Count - 1
                tmpTupleList.AddRange(_sectionList(i).GetNameAndSizeOfSelectedItems())
            Next
            Return tmpTupleList
        End Get
    End Property

    Protected Overrides Function ScrollToControl(givenActiveControl As Control) As Point
        ' Returning the current display origin, which is the current scroll offset, keeps the
        ' panel from jumping when a child control gets focus.
        Return Me.DisplayRectangle.Location
    End Function

    ''' <summary>
    ''' Initially collects and stores all sections
    ''' </summary>
    ''' <param name="controlFile">pointer to the wizXML file</param>
    Public Sub InitSections(ByRef controlFile As ClsIniFileWork)
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)

        ' Kept for AddSection, which passes it to each new section.
        _iniFileWorkControl = controlFile
        ' Create section container
        Dim i As Integer = 1
        Dim newSectionID As String
        ' Reads the keys until one is empty, a priority component has been reported, or 100 keys
        ' have been read. For example, with Section_1 to Section_3 set and Section_4 empty, three
        ' sections are tried.
        Do
            newSectionID = _iniFileWorkControl.ReadValue("main", "Section_" & i)
            If (newSectionID = "") Then
                Exit Do
            End If
            ' Checked before each section is added. When it is set, the remaining keys are skipped
            ' and UpdateWizard is sent instead.
            If _priorityComponentFound Then
                _eGlobalEvent.Send("Event", "UpdateWizard", "", "")
                Exit Do

            End If
            AddSection(newSectionID)
            i += 1
        Loop Until i > 100
        ' Adds the Right anchor, so each section, first sized to the container width minus 10, now
        ' stretches when the container is resized.
        AlignSections()

        ' First expand makes collapsed
        For i = 0 To _sectionList.Count - 1
            _sectionList(i).SwitchExpanded()
        Next

        ' A single section is expanded explicitly after the toggle above.
        If _sectionList.Count = 1 Then
            _sectionList(0).SectionExpand()
        End If

        ' Sent after the stack is built so listeners can recompute component counts and sizes.
        _eGlobalEvent.Send("Event", "UpdateComp", "", "")
        _eGlobalEvent.Send("Event", "UpdateSize", "", "")
    End Sub


    Public Sub RestoreScrollbar()
        ' Integer.MinValue marks an unset position. Before the initial scan finishes, or when no
        ' position is set, the setting is reset to 0 and the settings are serialized to MyWizXml.
        If ((_utilities.InitialScanFinished) And Not (_utilities.MySettings.ItemIntData("ScrollbarPosition") = Integer.MinValue)) Then
            ScrollPosY = _utilities.MySettings.ItemIntData("ScrollbarPosition")
        Else
            _utilities.MySettings.ItemIntData("ScrollbarPosition") = 0
            _utilities.MySettings.XmlSerialize(_utilities.MyWizXml)
        End If
    End Sub

    Public Sub DestroySections()
        If (_sectionList.Count > 0) Then
            ' For each section in reverse order, its components are destroyed, then the section is
            ' removed from Controls and disposed. Clearing the list afterwards lets InitSections
            ' rebuild from empty.
            For i As Integer = _sectionList.Count - 1 To 0 Step -1
                _sectionList(i).DestroyComponents()
                Me.Controls.Remove(_sectionList(i))
                _sectionList(i).Dispose()
                _sectionList(i) = Nothing
            Next
            _sectionList.Clear()
        End If
    End Sub

    Private Sub AddSection(ByVal sectionId As String)
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)

        Dim newSectionControl As New CtlSection()

        ' This section is still initialized and listed while hidden, so its items still count in
        ' every total.
        If sectionId = "section_sw_manager" Then
            newSectionControl.Visible = False
        End If

        Dim newCtrl As Boolean
        ' Only sections whose InitComponents returns True are shown and listed.
        newCtrl = newSectionControl.InitComponents(_iniFileWorkControl, sectionId)

        If (newCtrl) Then
            ' Add to SectionControl within sectionList
            newSectionControl.MyContainer = Me
            Me.Controls.Add(newSectionControl)
            _sectionList.Add(newSectionControl)
            ' A section's saved expand state is restored only after the initial scan has finished.
            If (_utilities.InitialScanFinished) Then
                newSectionControl.RestoreExpandState()
            End If
            ' Adjust size of new section
            newSectionControl.Width = Me.Width - 10
            ' Anchored only Top and Left here. AlignSections adds Right once every section has
            ' been created.
            newSectionControl.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        End If

    End Sub

    Private Sub AlignSections()
        Dim i As Integer
        For i = 0 To _sectionList.Count - 1
            _sectionList(i).Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Next i
    End Sub

    ''' <summary>
    '''  Align all sections
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SectionExpand()
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)

        ' With no sections there is nothing to stack.
        If (_sectionList.Count = 0) Then
            Exit Sub
        Else
            For n As Integer = 1 To _sectionList.Count - 1
                Try
                    ' Places each section directly below the one before it, while the first
                    ' section keeps its Top. For example, Top 0 with height 30 gives 30, then
                    ' height 50 gives 80. A failure is logged and the loop moves on to the next
                    ' section.
                    _sectionList(n).Top = _sectionList(n - 1).Top + (_sectionList(n - 1).Height)
                Catch ex As Exception
                    Log.Error("sectionList(n).Top = sectionList(n - 1).Top + (sectionList(n - 1).Height)")
                    Log.Error(ex.ToString)
                End Try
            Next n
        End If

    End Sub

    ''' <summary>
    '''  Returns a list of all components of the selected type
    ''' </summary>
    ''' <param name="sType"></param>
    ''' <returns></returns>
    Public Function GetSections(sType As String) As List(Of RegElement)
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Dim tmpSectionList As New List(Of RegElement)

        For i As Integer = 0 To _sectionList.Count - 1
            Dim tmpList As List(Of RegElement) = _sectionList(i).GetSection(sType)
            For n As Integer = 0 To tmpList.Count - 1
                Dim tmpItem As RegElement = tmpList(n)
                ' Removes duplicates by Filename, so the first occurrence in section order wins.
                If tmpSectionList.Exists(Function(x) x.Filename.Equals(tmpItem.Filename)) = False Then
                    tmpSectionList.Add(tmpItem)
                Else
                    ' Is already in, check next item
                End If
            Next
        Next i

        Return tmpSectionList
    End Function

    ''' <summary>
    '''  Returns the sum of size of all components in all sections
    ''' </summary>
    ''' <returns></returns>
    Public Function GetSizeOfSelectedSections() As Single
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Dim totalMemsize As Single = 0

        For i As Integer = 0 To _sectionList.Count - 1
            ' Adds each section's GetMemSize as a Single, with no extra unit conversion.
            Dim addMemsize As Single = _sectionList(i).GetMemSize
            totalMemsize += addMemsize
        Next
        Return totalMemsize

    End Function

    ''' <summary>
    '''   Returns the componentTitle of the component in the given wizfile
    ''' </summary>
    ''' <param name="filename"></param>
    ''' <returns></returns>
    Public Function GetComponentTitle(filename As String) As String
        ' returns component title out of registry file
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)

        For i As Integer = 0 To _sectionList.Count - 1
            Dim tmpString As String = _sectionList(i).GetComponentTitle(filename)
            ' Returns the first non-empty title in section order, or "" when no section knows the
            ' file. Each section's title must not be Nothing, because Equals is called on it.
            If Not tmpString.Equals("") Then
                Return tmpString
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    '''  Returns the sum of all selected components in all sections
    ''' </summary>
    ''' <returns></returns>
    Public Function GetNumberOfSelectedSections() As Integer
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)
        Dim totalNumComp As Integer = 0

        For i As Integer = 0 To _sectionList.Count - 1
            ' Adds each section's GetComponentCnt. Items that appear in several sections are
            ' counted once per section.
            Dim addComps As Integer = _sectionList(i).GetComponentCnt
            totalNumComp += addComps
        Next
        Return totalNumComp

    End Function

    ''' <summary>
    '''  Disable the selection checkbox of given component in all sections
    ''' </summary>
    ''' <param name="component"></param>
    Public Sub DisableCheckBox(component As RegElement)
        Log.Logger.Log(Nothing, log4net.Core.Level.Verbose, "+++", Nothing)

        For i As Integer = 0 To _sectionList.Count - 1
            ' The same component is passed to every section, so each section that lists it
            ' disables its checkbox.
            _sectionList(i).DisableCheckbox(component)
        Next

    End Sub

End Class
