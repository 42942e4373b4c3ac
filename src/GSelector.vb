' Shows a code entry box, a label box and a button side by side, and looks up each code in a list
' loaded over ODBC so the matching label appears next to it. Once DSN, SQL, CodeField and
' LabelField are all set, ConnectDataBase fills parallel code and label collections. Typing in the
' code box, or assigning Code, runs SetComboValue against those collections and raises Change.
' Layout in ResizeMe and the Change events wait for EndInit to set bInitDone, so designer
' assignments before that only store values. Clicks on the child controls are re-raised as this
' control's own events.
Imports GBasic

''' <summary>
''' DefaultEvent makes Change the handler the designer creates when the control is double-clicked.
''' </summary>
<System.ComponentModel.DefaultEvent("Change")> _
Public Class GSelector
    Inherits System.Windows.Forms.UserControl
    Implements ComponentModel.ISupportInitialize
#Region " Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Runs after InitializeComponent because it configures Button and mskCode, which must
        ' already exist.
        UserControl_Initialize()
    End Sub
#End Region

#Region "Events Declaration"
    Public Event Change(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event ButtonClick(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event Click(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event DblClick(ByVal Sender As Object, ByVal e As System.EventArgs)

#End Region

#Region "Private Events Handlers"
    Private Sub UserControl_Initialize()
        Button.Text = "..."
        MyBase.BackColor = SystemColors.Window
        With Me.mskCode
            .MaskInfo.PromptChar = " "c
            .CharacterCasing = CharacterCasing.Upper
            ' Copies the field's initial value of 5 directly; only the MaxLength setter maps 0 to
            ' UNLIMITED_LENGTH.
            .MaxLength = mvarMaxLength
        End With
    End Sub
    Public Sub BeginInit() Implements ComponentModel.ISupportInitialize.BeginInit
    End Sub
    Public Sub EndInit() Implements ComponentModel.ISupportInitialize.EndInit
        ' Setting bInitDone first lets UpdateContext and ResizeMe apply all stored state in one
        ' pass, and enables Change from then on.
        bInitDone = True
        UpdateContext()
        ResizeMe()
    End Sub
    Public Sub GConnectClose()
        'Clear Code & Description collections
        collCode = Nothing
        collLabel = Nothing
    End Sub
#End Region

#Region "IN-CODE changeable properties"
    Public Property CodeUpperLower() As Boolean
        Get
            ' True means mixed case is kept and false forces upper case; Lower casing set
            ' elsewhere would read as false.
            Return Me.mskCode.CharacterCasing = CharacterCasing.Normal
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                Me.mskCode.CharacterCasing = CharacterCasing.Normal
            Else
                Me.mskCode.CharacterCasing = CharacterCasing.Upper
            End If
        End Set
    End Property
    Public Property Tabul() As Boolean
        Get
            Return Me.txtLabel.TabStop
        End Get
        Set(ByVal tabulValue As Boolean)
            Me.txtLabel.TabStop = tabulValue
        End Set
    End Property
    Public Overrides Property ForeColor() As System.Drawing.Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            MyBase.ForeColor = Value
            mskCode.ForeColor = Value
            txtLabel.ForeColor = Value
        End Set
    End Property
    Public Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal Value As Color)
            MyBase.BackColor = Value
            mskCode.BackColor = Value
            txtLabel.BackColor = Value
        End Set
    End Property
    Property Code() As String
        Get
            ' Returns the box text only when it is a loaded code, so with codes "A1","B2" the text
            ' "A1" gives "A1" and "ZZ" gives "".
            Return GetBoundText()
        End Get
        Set(ByVal newValue As String)
            ' TextChanged from SetText would otherwise make mskCode_Change look up the code and
            ' raise Change a second time; the flag leaves a single Change, and only after EndInit.
            bSuppressEvent = True
            If mvarCodeVisible Then
                SetText(newValue)
                SetComboValue(newValue)
            Else
                ' With the code box hidden only the label is updated, so the box keeps its
                ' previous text and GetBoundText still reads that.
                SetComboValue(newValue)
            End If
            bSuppressEvent = False
            If bInitDone Then
                RaiseEvent Change(Me, Nothing)
            End If
        End Set
    End Property
    Property ButtonFont() As Font
        Get
            Return Button.Font
        End Get
        Set(ByVal FontValue As Font)
            Button.Font = FontValue
        End Set
    End Property
    Public Overrides Property Font() As Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal FontValue As Font)
            MyBase.Font = FontValue
            txtLabel.Font = FontValue
            mskCode.Font = FontValue
            ' Recomputes horizontal layout with the new font; it does nothing before EndInit.
            ResizeMe()
        End Set
    End Property

#End Region

#Region "OUT-CODE changeable properties"

    Public ReadOnly Property Label() As String
        Get
            ' Filled only by SetComboValue from the loaded label list.
            Return txtLabel.Text
        End Get
    End Property
    Property ButtonCaption() As String
        Get
            Return Button.Text
        End Get
        Set(ByVal name As String)
            Button.Text = name
        End Set
    End Property
    Property MaxLength() As Short
        Get
            Return mvarMaxLength
        End Get
        Set(ByVal newValue As Short)
            mvarMaxLength = newValue
            ' Zero is stored as 0 but the box gets UNLIMITED_LENGTH; e.g. 3 gives the box a limit
            ' of 3 and SetText("ABCDE") writes "ABC".
            mskCode.MaxLength = CInt(IIf(newValue = 0, UNLIMITED_LENGTH, newValue))
        End Set
    End Property
    Property Mask() As String
        Get
            Return Me.mskCode.EditMask
        End Get
        Set(ByVal newValue As String)
            Me.mskCode.EditMask = newValue
        End Set
    End Property
    Property DSN() As String
        Get
            Return mvarDSN
        End Get
        Set(ByVal newValue As String)
            ' Each of DSN, SQL, LabelField and CodeField reloads the lists, so they can be set in
            ' any order; the query first runs when the last of the four becomes non-empty and
            ' again on each later change.
            mvarDSN = newValue
            ConnectDataBase()
        End Set
    End Property
    Property [SQL]() As String
        Get
            Return mvarSQL
        End Get
        Set(ByVal newValue As String)
            mvarSQL = newValue
            ConnectDataBase()
        End Set
    End Property
    Property LabelField() As String
        Get
            Return mvarLabelField
        End Get
        Set(ByVal newValue As String)
            mvarLabelField = newValue
            ConnectDataBase()
        End Set
    End Property
    Property CodeField() As String
        Get
            Return mvarCodeField
        End Get
        Set(ByVal newValue As String)
            mvarCodeField = newValue
            ConnectDataBase()
        End Set
    End Property

#Region "Enabled & Visible management"
    Property Enabled() As Boolean
        Get
            Return mvarEnabled
        End Get
        Set(ByVal newValue As Boolean)
            'If Disabled, ButtonEnabled is set to False
            mvarEnabled = newValue
            ' Enabling or disabling also sets ButtonEnabled to the same value, so re-enabling
            ' re-enables the button.
            mvarButtonEnabled = newValue
            UpdateContext()
        End Set
    End Property
    Property ButtonEnabled() As Boolean
        Get
            Return mvarButtonEnabled
        End Get
        Set(ByVal newValue As Boolean)
            'Changeable onlywhen Enabled
            If mvarEnabled Then
                mvarButtonEnabled = newValue
                UpdateContext()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike ResizeMe this does not check bInitDone, so it applies changes immediately, also in
    ''' the designer.
    ''' </summary>
    Private Sub UpdateContext()
        'Update Enabled and Visible properties
        mskCode.Visible = mvarCodeVisible
        mskCode.Enabled = mvarEnabled
        Button.Visible = mvarButtonVisible
        Button.Enabled = mvarButtonEnabled
        txtLabel.Enabled = mvarEnabled
        If mvarEnabled Then
            ' Disabled boxes show SystemColors.Control; enabling restores the control's own
            ' BackColor.
            mskCode.BackColor = MyBase.BackColor
            txtLabel.BackColor = MyBase.BackColor
        Else
            mskCode.BackColor = SystemColors.Control
            txtLabel.BackColor = SystemColors.Control
        End If
    End Sub
    Property CodeVisible() As Boolean
        Get
            Return mvarCodeVisible
        End Get
        Set(ByVal newValue As Boolean)
            mvarCodeVisible = newValue
            UpdateContext()
            ResizeMe()
        End Set
    End Property
    Property ButtonVisible() As Boolean
        Get
            Return mvarButtonVisible
        End Get
        Set(ByVal newValue As Boolean)
            mvarButtonVisible = newValue
            UpdateContext()
            ResizeMe()
        End Set
    End Property
    Property CodeProportion() As Double
        Get
            Return mvarCodeProportion
        End Get
        Set(ByVal Value As Double)
            ' Values outside the open range 0 to 100 are silently ignored.
            If Value < 100 And Value > 0 Then
                mvarCodeProportion = Value
                ResizeMe()
            End If
        End Set
    End Property
    Property ButtonProportion() As Double
        Get
            Return mvarButtonProportion
        End Get
        Set(ByVal Value As Double)
            If Value < 100 And Value > 0 Then
                mvarButtonProportion = Value
                ResizeMe()
            End If
        End Set
    End Property

#End Region

#End Region

#Region "Private Declarations: Member Variables"
    Private mvarDSN As String
    Private mvarSQL As String
    Private mvarLabelField As String
    Private mvarCodeField As String
    Private mvarEnabled As Boolean = True
    Private mvarButtonEnabled As Boolean = True
    Private mvarButtonVisible As Boolean = True
    Private mvarCodeVisible As Boolean = True
    Private mvarMaxLength As Short = 5
    Private mvarButtonProportion As Double = 10
    Private mvarCodeProportion As Double = 16
#Region "Private Constants and Variables"
    ''' <summary>
    ''' collCode and collLabel are parallel: index i of each comes from the same result row; Nothing
    ''' means no list is loaded.
    ''' </summary>
    Private collCode As Specialized.StringCollection
    Private collLabel As Specialized.StringCollection
    Private bInitDone As Boolean
    ''' <summary>
    ''' Set only during the Code setter to keep mskCode_Change from reacting to programmatic text.
    ''' </summary>
    Private bSuppressEvent As Boolean
    ''' <summary>
    ''' Used as the code box limit when MaxLength is 0.
    ''' </summary>
    Private Const UNLIMITED_LENGTH As Integer = &H7FFF
#End Region
#End Region

#Region "Private Declarations: Implementation"
    Private Sub Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
            Handles Button.Click
        ' Child events are re-raised with Me as sender and no arguments, so handlers see the
        ' selector rather than its parts.
        RaiseEvent ButtonClick(Me, Nothing)
    End Sub
    Private Sub txtLabel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles txtLabel.Click
        RaiseEvent Click(Me, Nothing)
    End Sub
    Private Sub txtLabel_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles txtLabel.DoubleClick
        RaiseEvent DblClick(Me, Nothing)
    End Sub

    Private Sub mskCode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mskCode.Click
        RaiseEvent Click(Me, Nothing)
    End Sub

    Private Sub mskCode_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mskCode.DoubleClick
        RaiseEvent DblClick(Me, Nothing)
    End Sub

    Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
            Handles mskCode.TextChanged
        ' Both conditions are evaluated because Or does not short-circuit; either one skips the
        ' lookup and the event.
        If Not bInitDone Or bSuppressEvent Then Exit Sub
        SetComboValue(Me.mskCode.Text)
        RaiseEvent Change(Me, Nothing)
    End Sub
    Private Sub ConnectDataBase()
        'EXIT WITHOUT OPENDATABASE
        If mvarDSN = "" Or mvarSQL = "" Or mvarCodeField = "" Or mvarLabelField = "" Then
            GConnectClose()
            Exit Sub
        End If

        Dim dataBase As Odbc.OdbcConnection
        Dim simpleDataReader As Odbc.OdbcDataReader
        Dim dbSource As String
        Dim dataBaseCommand As Odbc.OdbcCommand
        Dim G As GGBasic = New GBGlobal().GB
        ' Credentials come from the shared GBasic object and are appended to the DSN in the
        ' connection string.
        dbSource = "DSN=" & mvarDSN & ";UID=" & G._UserName & ";PWD=" & G._Password
        'reads the labels and codes collection
        collLabel = New Specialized.StringCollection
        ' New empty lists are created before connecting, so if the connection or query fails every
        ' lookup misses and labels are cleared.
        collCode = New Specialized.StringCollection
        Try
            dataBase = New Odbc.OdbcConnection(dbSource)
            dataBaseCommand = New Odbc.OdbcCommand(mvarSQL, dataBase)
            dataBase.Open()
            simpleDataReader = dataBaseCommand.ExecuteReader()
        Catch
            ' dataBase is Nothing if the connection constructor itself threw.
            If Not dataBase Is Nothing Then dataBase.Close()
            Exit Sub
        End Try
        ' Finally closes the reader and connection even if reading fails; that exception still
        ' propagates to the property setter.
        Try
            If simpleDataReader.HasRows Then
                While simpleDataReader.Read
                    ' Null fields are stored as "" so both lists keep the same length and indices
                    ' stay paired.
                    If IsDBNull(simpleDataReader.Item(mvarLabelField)) Then
                        collLabel.Add("")
                    Else
                        collLabel.Add(CStr(simpleDataReader.Item(mvarLabelField)))
                    End If
                    If IsDBNull(simpleDataReader.Item(mvarCodeField)) Then
                        collCode.Add("")
                    Else
                        collCode.Add(CStr(simpleDataReader.Item(mvarCodeField)))
                    End If
                End While
            End If
        Finally
            simpleDataReader.Close()
            dataBase.Close()
        End Try
    End Sub

    Private Function GetBoundText() As String
        'RETURN THE CURRENT TEXTCODE
        If Not collCode Is Nothing AndAlso collCode.IndexOf(Me.mskCode.Text) >= 0 Then
            Return Me.mskCode.Text
        Else
            Return ""
        End If
    End Function
    Private Sub SetText(ByVal [Text] As String)
        'INPUT TEXT LONGER THAN MAX LENGTH FOR ANY REASON;CUT THE TEXT
        If [Text] Is Nothing Then [Text] = ""
        ' Truncates only when MaxLength is positive, e.g. MaxLength 5 turns "ABCDEFG" into
        ' "ABCDE"; Nothing becomes "".
        If mvarMaxLength > 0 And Len([Text]) > mvarMaxLength Then
            [Text] = Strings.Left([Text], mvarMaxLength)
        End If
        Me.mskCode.Text = [Text]
    End Sub
    Private Sub SetComboValue(ByVal value As String)
        '!!! PLEASE !!! BE VERY CAREFUL WHILE MODIFYING THIS ROUTINE
        'Risk of StackOverflow exception!!!!!

        'CONTROL IS CONNECTED TO THE DB

        If Not (collCode Is Nothing) Then
            'INPUT TEXT IS IN SYNCH WITH COMBO
            'LIST SO SELECT IT FROM LIST(WITHOUT
            'VALIDATION);
            Dim iPos As Integer
            ' StringCollection.IndexOf uses string equality, so matching is case-sensitive and
            ' with duplicate codes the first row's label wins.
            iPos = collCode.IndexOf([value])
            If iPos >= 0 Then
                txtLabel.Text = collLabel.Item(iPos)
            Else
                'INPUT IS NOT IN SYNCH WITH COMBO
                'LIST, SO CLEAR THE LABEL (WITHOUT
                'VALIDATION)
                txtLabel.Text = ""
            End If
        End If
    End Sub
    Private Sub mskCode_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles mskCode.Resize
        ' The whole control takes the code box height, so a taller font in the box makes the
        ' selector and its other parts taller.
        Dim codeHeight As Integer = mskCode.Height
        Me.Height = codeHeight
        txtLabel.Height = codeHeight
        Button.Height = codeHeight

    End Sub
    Private Sub ResizeMe()
        ' Before EndInit sizes are left as the designer set them.
        If Not bInitDone Then Exit Sub 'Exit if Property Manager is showing (During the manipulation of the control)

        txtLabel.Top = 0
        mskCode.Top = 0
        Button.Top = 0

        ' E.g. width 200, code box 50, button 25: label starts at 53 and is 119 wide, and the
        ' button starts at 175, ending at 200.
        If mvarCodeVisible Then
            mskCode.Left = 0
            txtLabel.Left = mskCode.Left + mskCode.Width + 3
            If mvarButtonVisible Then
                txtLabel.Width = Me.Width - mskCode.Width - Button.Width - 6
            Else
                txtLabel.Width = Me.Width - mskCode.Width - 3
            End If
        Else
            ' With the code box hidden the label starts at 0; with the button also hidden it fills
            ' the full width.
            txtLabel.Left = 0
            If mvarButtonVisible Then
                txtLabel.Width = Me.Width - Button.Width - 3
            Else
                txtLabel.Width = Me.Width
            End If
        End If
        ' A hidden button is still positioned, just past the label's right edge.
        Button.Left = txtLabel.Left + txtLabel.Width + 3
    End Sub
    Private Sub GSelector_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
            Handles MyBase.Resize
        ' Every size change relayouts the children.
        ResizeMe()
    End Sub
#End Region

#Region "ButtonPicture"
    Property ButtonPicture() As Image
        Get
            Return Button.Image
        End Get
        Set(ByVal value As Image)
            Button.Image = value
        End Set
    End Property

#End Region
End Class
