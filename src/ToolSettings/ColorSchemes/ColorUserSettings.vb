Imports C1.Win.C1Ribbon
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization
Imports C1.Win.C1Input
Imports C1.Win.C1Command

Namespace ToolSettings.ColorSchemes

    ''' <summary>
    ''' Holds one scheme's ribbon, command and input styles, every interface colour and six font
    ''' settings. In the XML file each colour is a string element named after its Color property,
    ''' while the Color properties themselves are ignored by the serializer.
    ''' </summary>
    <System.Serializable()>
    Public Class ColorUserSettings
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' These initializers are the values kept for any element missing from a scheme file. The
        ''' private constructor sets nothing, and the serializer calls setters only for elements it
        ''' finds.
        ''' </summary>
        Private _ColorSchemaName As String = "Windows"
        ''' <summary>
        ''' The ribbon style starts at Windows7. An instance read from a file that has no
        ''' WindowStyle element therefore keeps Windows7, and loadFromFile then copies that value
        ''' onto the live scheme as its VisualStyle.
        ''' </summary>
        Private _VisualStyle As C1.Win.C1Ribbon.VisualStyle = C1.Win.C1Ribbon.VisualStyle.Windows7
        ''' <summary>
        ''' The Windows case and Case Else also assign Custom, so only the Blue, Silver and Black
        ''' presets move the command-dock style away from this value.
        ''' </summary>
        Private _VisualStyleCommandDock As C1.Win.C1Command.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        ''' <summary>
        ''' Like the dock style, the input style leaves Custom only in the three Office2010 presets.
        ''' The Windows case and unknown names keep Custom.
        ''' </summary>
        Private _VisualStyleC1Input As C1.Win.C1Input.VisualStyle = C1.Win.C1Input.VisualStyle.Custom
        ''' <summary>
        ''' No case of the named constructor assigns the radius, so every preset ends up with 7. So
        ''' does every file that lacks this element.
        ''' </summary>
        Private _ToolTipWindowCornerRadius As Integer = 7
        ''' <summary>
        ''' A SystemColors entry follows the current Windows settings only while held as a Color.
        ''' toArgb writes its resolved RGB numbers, so after a save and reload the value is fixed.
        ''' </summary>
        Private _ControlBackColor As Color = SystemColors.Control
        ''' <summary>
        ''' WhiteSmoke lasts only in instances built by the private constructor. Every preset case
        ''' replaces it, for example with 226,235,246 in Blue.
        ''' </summary>
        Private _ControlHeaderBackColor As Color = Color.WhiteSmoke
        ''' <summary>
        ''' Every preset replaces this link colour: Blue and Windows use 76,92,192, Silver uses
        ''' 108,128,164, and Black and unknown names use 65,105,225.
        ''' </summary>
        Private _SettingLinkColor As Color = Color.Blue
        Private _FlexGridBackColor As Color = Color.Beige
        ''' <summary>
        ''' Blue, Silver and Windows replace this system text colour with plain black 0,0,0. Black
        ''' and unknown names use light 252,252,252 on a 128,128,128 grid background.
        ''' </summary>
        Private _FlexGridForeColor As Color = SystemColors.WindowText
        Private _FlexGridHeaderBackColor As Color = Color.PaleGoldenrod
        Private _FlexGridHeaderSecondBackColor As Color = Color.LightGoldenrodYellow
        ''' <summary>
        ''' Highlight and focus share the same system defaults here. Each preset, however, makes the
        ''' focus back colour 20 higher per channel than the highlight, capped at 255. Windows
        ''' 51,153,255 becomes 71,173,255, and Black 254,213,51 becomes 255,233,71.
        ''' </summary>
        Private _FlexGridHighlightBackColor As Color = SystemColors.Highlight
        Private _FlexGridHighlightForeColor As Color = SystemColors.HighlightText
        Private _FlexGridFocusBackColor As Color = SystemColors.Highlight
        ''' <summary>
        ''' Each preset gives the focus fore colour the same value as the highlight fore colour, for
        ''' example 128,64,0 in Blue and 255,255,255 in Windows.
        ''' </summary>
        Private _FlexGridFocusForeColor As Color = SystemColors.HighlightText
        ''' <summary>
        ''' The grid label, chart label and suggested-rating defaults all use the system Info pair,
        ''' the colours Windows uses for tooltips.
        ''' </summary>
        Private _FlexGridLabelBackColor As Color = SystemColors.Info
        Private _FlexGridLabelForeColor As Color = SystemColors.InfoText
        ''' <summary>
        ''' The picture-box default Beige is the same as the grid background default above.
        ''' </summary>
        Private _PicBoxBackColor As Color = Color.Beige
        Private _PicBoxForeColor As Color = Color.Black
        Private _PicBoxLinkColor As Color = Color.DarkBlue
        Private _ChartsLabelBackColor As Color = SystemColors.Info
        Private _ChartsLabelForeColor As Color = SystemColors.InfoText
        Private _TorrelioTextBoxToolBarInactiveColor As Color = SystemColors.GradientInactiveCaption
        ''' <summary>
        ''' Every preset sets the active start and end colours to 255,255,255 and 185,209,234. These
        ''' two system defaults therefore last only in instances made by the private constructor, or
        ''' for elements a file leaves out.
        ''' </summary>
        Private _TorrelioTextBoxToolBarActiveStartColor As Color = SystemColors.Window
        Private _TorrelioTextBoxToolBarActiveEndColor As Color = SystemColors.GradientActiveCaption
        ''' <summary>
        ''' The point back default PaleGoldenrod is the same as the grid header default above.
        ''' </summary>
        Private _TorrelioTextBoxPointBackColor As Color = Color.PaleGoldenrod
        Private _SuggestedRatingBackColor As Color = SystemColors.Info
        Private _BoilerPlatesForeColor As Color = Color.Black
        Private _BoilerPlatesEvenRowBackColor As Color = Color.White
        ''' <summary>
        ''' Opaque with red 255, green 239, blue 239. toArgb writes it as "255,239,239", leaving out
        ''' the alpha.
        ''' </summary>
        Private _BoilerPlatesOddRowBackColor As Color = Color.FromArgb(255, 255, 239, 239)
        Private _DocListForeColor As Color = Color.Black
        Private _DocListEvenRowBackColor As Color = Color.White
        ''' <summary>
        ''' Color.FromArgb takes alpha first here too, giving opaque red 239, green 255, blue 255,
        ''' which toArgb writes as "239,255,255".
        ''' </summary>
        Private _DocListOddRowBackColor As Color = Color.FromArgb(255, 239, 255, 255)
        ''' <summary>
        ''' A file without a DocListHeaderBackColor element deserializes to this 189,255,255. It
        ''' does not get a preset value such as the 189,202,222 of Blue and Windows.
        ''' </summary>
        Private _DocListHeaderBackColor As Color = Color.FromArgb(255, 189, 255, 255)
        ''' <summary>
        ''' No preset case changes the fonts, so every scheme built by the named constructor starts
        ''' with these six.
        ''' </summary>
        Private _FontMenu As FontSetting = New FontSetting("Segoe UI", 8.25)
        ''' <summary>
        ''' At size 20 the caption font is the largest of the six. The others range from 8 to 10.
        ''' </summary>
        Private _FontMenuCaption As FontSetting = New FontSetting("Segoe UI Light", 20)
        Private _FontTool As FontSetting = New FontSetting("Segoe UI", 9)
        Private _FontUserText As FontSetting = New FontSetting("Segoe UI", 8)
        Private _FontFlexGrid As FontSetting = New FontSetting("Segoe UI", 9)
        Private _FontContent As FontSetting = New FontSetting("Segoe UI", 10)

        'for serialization purposes
        Private Sub New()

        End Sub

        ''' <summary>
        ''' Builds a preset from a scheme name. The name is compared with the ColorSchemaTypes
        ''' member names, so "Blue", "Silver", "Black" and "Windows" select their presets and any
        ''' other text takes Case Else.
        ''' </summary>
        Public Sub New(ByVal colorSchemaName As String)
            ' Chains to the parameterless constructor so the field defaults are in place first.
            ' Every case below then overwrites all colours and the three styles, but never the
            ' fonts or ToolTipWindowCornerRadius.
            Me.New()
            ' Raises PropertyChanged, but no handler can be attached while the constructor is
            ' still running.
            Me.ColorSchemaName = colorSchemaName
            ' Select Case compares strings under the project's Option Compare setting. Under
            ' Binary, the Visual Basic default, "blue" does not match "Blue" and goes to Case
            ' Else.
            Select Case colorSchemaName

                ' ColorSchemaTypes.Blue.ToString() gives the member name "Blue". Renaming an enum
                ' member therefore changes which scheme names reach this case.
                Case ColorSchemaTypes.Blue.ToString()
                    ' Each control library has its own VisualStyle enum, so the same
                    ' Office2010Blue look is assigned three times, once per type.
                    Me.VisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2010Blue
                    Me.VisualStyleCommandDock = C1.Win.C1Command.VisualStyle.Office2010Blue
                    Me.VisualStyleC1Input = C1.Win.C1Input.VisualStyle.Office2010Blue

                    ' fromArgb catches its own errors. A mistyped string on any preset line leaves
                    ' that colour as an empty Color instead of stopping the constructor.
                    Me.ControlBackColor = fromArgb("226,235,246")
                    ' Blue uses the same 255,228,138 for the control header, grid highlight, grid
                    ' label and suggested-rating backgrounds.
                    Me.ControlHeaderBackColor = fromArgb("255,228,138")
                    Me.SettingLinkColor = fromArgb("76,92,192")
                    Me.FlexGridBackColor = fromArgb("242,246,255")
                    Me.FlexGridForeColor = fromArgb("0,0,0")
                    ' The second header colour is a lighter step of the first: 180,204,234 here
                    ' against 200,216,244 on the next line.
                    Me.FlexGridHeaderBackColor = fromArgb("180,204,234")
                    Me.FlexGridHeaderSecondBackColor = fromArgb("200,216,244")
                    Me.FlexGridHighlightBackColor = fromArgb("255,228,138")
                    Me.FlexGridHighlightForeColor = fromArgb("128,64,0")
                    ' Focus is highlight plus 20 per channel, capped at 255, so 255,228,138 gives
                    ' 255,248,158.
                    Me.FlexGridFocusBackColor = fromArgb("255,248,158")
                    Me.FlexGridFocusForeColor = fromArgb("128,64,0")
                    Me.FlexGridLabelBackColor = fromArgb("255,228,138")
                    Me.FlexGridLabelForeColor = fromArgb("96,48,0")
                    Me.PicBoxBackColor = fromArgb("248,250,255")
                    Me.PicBoxForeColor = fromArgb("0,0,0")
                    Me.PicBoxLinkColor = fromArgb("32,64,164")
                    Me.ChartsLabelBackColor = fromArgb("225,245,255")
                    Me.ChartsLabelForeColor = fromArgb("0,0,0")
                    ' This is the only four-part value: alpha 150 over RGB 215,228,242, so this
                    ' toolbar colour is partly transparent. It is the same in every preset.
                    Me.TorrelioTextBoxToolBarInactiveColor = fromArgb("150,215,228,242")
                    Me.TorrelioTextBoxToolBarActiveStartColor = fromArgb("255,255,255")
                    Me.TorrelioTextBoxToolBarActiveEndColor = fromArgb("185,209,234")
                    Me.TorrelioTextBoxPointBackColor = fromArgb("227,242,246")
                    Me.SuggestedRatingBackColor = fromArgb("255,228,138")

                    Me.BoilerPlatesForeColor = fromArgb("0,0,0")
                    Me.BoilerPlatesEvenRowBackColor = fromArgb("255,255,255")
                    ' Blue's boiler-plate and document-list values in this group are identical to
                    ' the Windows preset's. The two presets differ only in the colours above this
                    ' group.
                    Me.BoilerPlatesOddRowBackColor = fromArgb("255,245,239")
                    Me.DocListForeColor = fromArgb("0,0,0")
                    Me.DocListEvenRowBackColor = fromArgb("255,255,255")
                    Me.DocListOddRowBackColor = fromArgb("239,247,255")
                    Me.DocListHeaderBackColor = fromArgb("189,202,222")





                ' Silver keeps Blue's highlight, focus and label backgrounds and label fore
                ' colour. Its highlight and focus text is 112,56,0 instead of Blue's 128,64,0.
                Case ColorSchemaTypes.Silver.ToString()
                    Me.VisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2010Silver
                    Me.VisualStyleCommandDock = C1.Win.C1Command.VisualStyle.Office2010Silver
                    Me.VisualStyleC1Input = C1.Win.C1Input.VisualStyle.Office2010Silver

                    Me.ControlBackColor = fromArgb("229,229,231")
                    ' Unlike Blue and Black, Silver's control header is a grey, 172,172,174,
                    ' rather than its highlight colour.
                    Me.ControlHeaderBackColor = fromArgb("172,172,174")
                    Me.SettingLinkColor = fromArgb("108,128,164")
                    Me.FlexGridBackColor = fromArgb("240,240,242")
                    Me.FlexGridForeColor = fromArgb("0,0,0")
                    Me.FlexGridHeaderBackColor = fromArgb("240,226,178")
                    Me.FlexGridHeaderSecondBackColor = fromArgb("245,234,202")
                    Me.FlexGridHighlightBackColor = fromArgb("255,228,138")
                    Me.FlexGridHighlightForeColor = fromArgb("112,56,0")
                    Me.FlexGridFocusBackColor = fromArgb("255,248,158")
                    Me.FlexGridFocusForeColor = fromArgb("112,56,0")
                    Me.FlexGridLabelBackColor = fromArgb("255,228,138")
                    Me.FlexGridLabelForeColor = fromArgb("96,48,0")
                    Me.PicBoxBackColor = fromArgb("252,252,253")
                    Me.PicBoxForeColor = fromArgb("0,0,0")
                    Me.PicBoxLinkColor = fromArgb("56,72,164")
                    Me.ChartsLabelBackColor = fromArgb("245,245,248")
                    Me.ChartsLabelForeColor = fromArgb("0,0,0")
                    Me.TorrelioTextBoxToolBarInactiveColor = fromArgb("150,215,228,242")
                    Me.TorrelioTextBoxToolBarActiveStartColor = fromArgb("255,255,255")
                    Me.TorrelioTextBoxToolBarActiveEndColor = fromArgb("185,209,234")
                    ' In Silver the text-box point background equals the grid background,
                    ' 240,240,242. Windows pairs them the same way with 246,242,227.
                    Me.TorrelioTextBoxPointBackColor = fromArgb("240,240,242")
                    Me.SuggestedRatingBackColor = fromArgb("255,228,138")

                    Me.BoilerPlatesForeColor = fromArgb("0,0,0")
                    Me.BoilerPlatesEvenRowBackColor = fromArgb("255,255,255")
                    Me.BoilerPlatesOddRowBackColor = fromArgb("250,247,240")
                    Me.DocListForeColor = fromArgb("0,0,0")
                    Me.DocListEvenRowBackColor = fromArgb("255,255,255")
                    Me.DocListOddRowBackColor = fromArgb("239,242,246")
                    Me.DocListHeaderBackColor = fromArgb("202,208,212")


                ' Black is the only named preset with a dark grid: a 128,128,128 background with
                ' 252,252,252 text, and a 72,72,72 picture box with 244,244,244 text.
                Case ColorSchemaTypes.Black.ToString()
                    Me.VisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2010Black
                    Me.VisualStyleCommandDock = C1.Win.C1Command.VisualStyle.Office2010Black
                    Me.VisualStyleC1Input = C1.Win.C1Input.VisualStyle.Office2010Black

                    ' The control background here is a mid grey, 116,116,116, a step darker than
                    ' the 128,128,128 grid background.
                    Me.ControlBackColor = fromArgb("116,116,116")
                    Me.ControlHeaderBackColor = fromArgb("254,213,51")
                    Me.SettingLinkColor = fromArgb("65,105,225")

                    Me.FlexGridBackColor = fromArgb("128,128,128")
                    Me.FlexGridForeColor = fromArgb("252,252,252")
                    Me.FlexGridHeaderBackColor = fromArgb("96,96,96")
                    Me.FlexGridHeaderSecondBackColor = fromArgb("104,104,104")
                    Me.FlexGridHighlightBackColor = fromArgb("254,213,51")
                    Me.FlexGridHighlightForeColor = fromArgb("64,12,0")
                    Me.FlexGridFocusBackColor = fromArgb("255,233,71")
                    Me.FlexGridFocusForeColor = fromArgb("64,12,0")
                    Me.FlexGridLabelBackColor = fromArgb("254,213,51")
                    Me.FlexGridLabelForeColor = fromArgb("64,12,0")

                    Me.PicBoxBackColor = fromArgb("72,72,72")
                    Me.PicBoxForeColor = fromArgb("244,244,244")
                    Me.PicBoxLinkColor = fromArgb("65,105,225")

                    ' Chart labels stay light, 242,242,242 with black text, even in this dark
                    ' preset.
                    Me.ChartsLabelBackColor = fromArgb("242,242,242")
                    Me.ChartsLabelForeColor = fromArgb("0,0,0")

                    Me.TorrelioTextBoxToolBarInactiveColor = fromArgb("150,215,228,242")
                    Me.TorrelioTextBoxToolBarActiveStartColor = fromArgb("255,255,255")
                    Me.TorrelioTextBoxToolBarActiveEndColor = fromArgb("185,209,234")
                    Me.TorrelioTextBoxPointBackColor = fromArgb("212,212,212")
                    Me.SuggestedRatingBackColor = fromArgb("254,213,51")


                    ' Boiler-plate and document-list text stays black here. It is paired with
                    ' 240,240,240 even rows rather than the white that the other named presets
                    ' use.
                    Me.BoilerPlatesForeColor = fromArgb("0,0,0")
                    Me.BoilerPlatesEvenRowBackColor = fromArgb("240,240,240")
                    Me.BoilerPlatesOddRowBackColor = fromArgb("240,230,220")
                    Me.DocListForeColor = fromArgb("0,0,0")
                    Me.DocListEvenRowBackColor = fromArgb("240,240,240")
                    Me.DocListOddRowBackColor = fromArgb("229,239,245")
                    Me.DocListHeaderBackColor = fromArgb("172,192,210")


                ' The three styles repeat the field defaults (Windows7, Custom, Custom), but the
                ' colours below replace the field defaults.
                Case ColorSchemaTypes.Windows.ToString()
                    Me.VisualStyle = C1.Win.C1Ribbon.VisualStyle.Windows7
                    Me.VisualStyleCommandDock = C1.Win.C1Command.VisualStyle.Custom
                    Me.VisualStyleC1Input = C1.Win.C1Input.VisualStyle.Custom
                    Me.ControlBackColor = fromArgb("236, 241, 246")
                    Me.ControlHeaderBackColor = fromArgb("212,220,230")
                    Me.SettingLinkColor = fromArgb("76,92,192")

                    Me.FlexGridBackColor = fromArgb("246,242,227")
                    Me.FlexGridForeColor = fromArgb("0,0,0")
                    Me.FlexGridHeaderBackColor = fromArgb("234,224,180")
                    Me.FlexGridHeaderSecondBackColor = fromArgb("240,232,200")
                    ' Windows is the only named preset with a blue highlight and white text. The
                    ' Office2010 presets use a yellow highlight with brown text.
                    Me.FlexGridHighlightBackColor = fromArgb("51,153,255")
                    Me.FlexGridHighlightForeColor = fromArgb("255,255,255")
                    Me.FlexGridFocusBackColor = fromArgb("71,173,255")
                    Me.FlexGridFocusForeColor = fromArgb("255,255,255")
                    ' The Windows label and suggested-rating backgrounds share 255,252,225.
                    Me.FlexGridLabelBackColor = fromArgb("255,252,225")
                    Me.FlexGridLabelForeColor = fromArgb("0,0,0")

                    Me.PicBoxBackColor = fromArgb("252,250,238")
                    Me.PicBoxForeColor = fromArgb("0,0,0")
                    Me.PicBoxLinkColor = fromArgb("32,64,164")

                    Me.ChartsLabelBackColor = fromArgb("255,255,225")
                    Me.ChartsLabelForeColor = fromArgb("0,0,0")

                    Me.TorrelioTextBoxToolBarInactiveColor = fromArgb("150,215,228,242")
                    Me.TorrelioTextBoxToolBarActiveStartColor = fromArgb("255,255,255")
                    Me.TorrelioTextBoxToolBarActiveEndColor = fromArgb("185,209,234")
                    Me.TorrelioTextBoxPointBackColor = fromArgb("246,242,227")
                    Me.SuggestedRatingBackColor = fromArgb("255,252,225")

                    Me.BoilerPlatesForeColor = fromArgb("0,0,0")
                    Me.BoilerPlatesEvenRowBackColor = fromArgb("255,255,255")
                    Me.BoilerPlatesOddRowBackColor = fromArgb("255,245,239")
                    Me.DocListForeColor = fromArgb("0,0,0")
                    Me.DocListEvenRowBackColor = fromArgb("255,255,255")
                    Me.DocListOddRowBackColor = fromArgb("239,247,255")
                    Me.DocListHeaderBackColor = fromArgb("189,202,222")


                ' Unknown names get exactly the Black colours, but Custom for all three
                ' control-library styles instead of the Office2010Black styles.
                Case Else
                    Me.VisualStyle = C1.Win.C1Ribbon.VisualStyle.Custom
                    Me.VisualStyleCommandDock = C1.Win.C1Command.VisualStyle.Custom
                    Me.VisualStyleC1Input = C1.Win.C1Input.VisualStyle.Custom
                    ' Every colour in this case is a copy of the Black case. A change to Black's
                    ' colours has to be repeated here for unknown names to follow it.
                    Me.ControlBackColor = fromArgb("116,116,116")
                    Me.ControlHeaderBackColor = fromArgb("254,213,51")
                    Me.SettingLinkColor = fromArgb("65,105,225")

                    Me.FlexGridBackColor = fromArgb("128,128,128")
                    Me.FlexGridForeColor = fromArgb("252,252,252")
                    Me.FlexGridHeaderBackColor = fromArgb("96,96,96")
                    Me.FlexGridHeaderSecondBackColor = fromArgb("104,104,104")
                    Me.FlexGridHighlightBackColor = fromArgb("254,213,51")
                    Me.FlexGridHighlightForeColor = fromArgb("64,12,0")
                    Me.FlexGridFocusBackColor = fromArgb("255,233,71")
                    Me.FlexGridFocusForeColor = fromArgb("64,12,0")
                    Me.FlexGridLabelBackColor = fromArgb("254,213,51")
                    Me.FlexGridLabelForeColor = fromArgb("64,12,0")

                    Me.PicBoxBackColor = fromArgb("72,72,72")
                    Me.PicBoxForeColor = fromArgb("244,244,244")
                    Me.PicBoxLinkColor = fromArgb("65,105,225")

                    Me.ChartsLabelBackColor = fromArgb("242,242,242")
                    Me.ChartsLabelForeColor = fromArgb("0,0,0")

                    Me.TorrelioTextBoxToolBarInactiveColor = fromArgb("150,215,228,242")
                    Me.TorrelioTextBoxToolBarActiveStartColor = fromArgb("255,255,255")
                    Me.TorrelioTextBoxToolBarActiveEndColor = fromArgb("185,209,234")
                    Me.TorrelioTextBoxPointBackColor = fromArgb("212,212,212")
                    Me.SuggestedRatingBackColor = fromArgb("254,213,51")

                    Me.BoilerPlatesForeColor = fromArgb("0,0,0")
                    Me.BoilerPlatesEvenRowBackColor = fromArgb("240,240,240")
                    Me.BoilerPlatesOddRowBackColor = fromArgb("240,230,220")
                    Me.DocListForeColor = fromArgb("0,0,0")
                    Me.DocListEvenRowBackColor = fromArgb("240,240,240")
                    Me.DocListOddRowBackColor = fromArgb("229,239,245")
                    Me.DocListHeaderBackColor = fromArgb("172,192,210")

            End Select
        End Sub


        ''' <summary>
        ''' Not written to the scheme file. The name instead becomes part of the file name that
        ''' loadFromFile and saveInitial build.
        ''' </summary>
        <Xml.Serialization.XmlIgnore()>
        Public Property ColorSchemaName As String
            Get
                Return _ColorSchemaName
            End Get
            Set(value As String)
                ' No check is made here, so any text, or Nothing, is stored. With Nothing,
                ' loadFromFile and saveInitial throw when they call ToString on it while building
                ' the path, and they only log at Debug.
                _ColorSchemaName = value
                NotifyPropertyChanged("ColorSchemaName")
            End Set
        End Property

        ''' <summary>
        ''' Not written to the file. An instance read from XML gets its ribbon style only through
        ''' WindowStyle, which is serialized.
        ''' </summary>
        <Xml.Serialization.XmlIgnore()>
        Public Property VisualStyle As C1.Win.C1Ribbon.VisualStyle
            Get
                Return _VisualStyle
            End Get
            Set(value As C1.Win.C1Ribbon.VisualStyle)
                ' WindowStyle reads this same field, so a change here also changes the value
                ' written to the file.
                _VisualStyle = value
                NotifyPropertyChanged("VisualStyle")
            End Set
        End Property

        ''' <summary>
        ''' Not written to the file, so an instance read from XML holds the field default Custom
        ''' here. loadFromFile copies it onto this instance only when it is not Custom.
        ''' </summary>
        <Xml.Serialization.XmlIgnore()>
        Public Property VisualStyleCommandDock As C1.Win.C1Command.VisualStyle
            Get
                Return _VisualStyleCommandDock
            End Get
            Set(value As C1.Win.C1Command.VisualStyle)
                ' Assignments from loadFromFile go through this setter, so they raise
                ' PropertyChanged for the dock style.
                _VisualStyleCommandDock = value
                NotifyPropertyChanged("VisualStyleCommandDock")
            End Set
        End Property

        ''' <summary>
        ''' Not written to the file and not copied by loadFromFile, so it keeps whatever the
        ''' constructor set.
        ''' </summary>
        <Xml.Serialization.XmlIgnore()>
        Public Property VisualStyleC1Input As C1.Win.C1Input.VisualStyle
            Get
                Return _VisualStyleC1Input
            End Get
            Set(value As C1.Win.C1Input.VisualStyle)
                ' Only the named constructor sets this, so a scheme made by the private
                ' constructor keeps Custom.
                _VisualStyleC1Input = value
                NotifyPropertyChanged("VisualStyleC1Input")
            End Set
        End Property

        ''' <summary>
        ''' Serialized in place of VisualStyle. It maps between the scheme enum and the ribbon style
        ''' through ColorSchemaTypeOperator in both directions.
        ''' </summary>
        Public Property WindowStyle As ColorSchemaTypes
            Get
                ' No value is stored for WindowStyle itself. Each read converts the current
                ' _VisualStyle, so the serializer writes whatever ColorSchemaTypeOperator maps the
                ' ribbon style to at that moment.
                Return ColorSchemaTypeOperator.FromC1VisualStyle(Me._VisualStyle)
            End Get
            Set(value As ColorSchemaTypes)
                ' The local variable shadows the field, so only Me._VisualStyle reaches the field.
                ' This setter raises no PropertyChanged, not even for VisualStyle.
                Dim _VisualStyle = ColorSchemaTypeOperator.ToC1VisualStyle(value)
                ' When the check fails, _VisualStyle keeps its earlier value. For a freshly
                ' deserialized instance that is the Windows7 field default.
                If Not IsNothing(_VisualStyle) Then
                    Me._VisualStyle = _VisualStyle
                End If
            End Set
        End Property

        ''' <summary>
        ''' Written to the file and copied back by loadFromFile. There is no range check, so any
        ''' integer is stored.
        ''' </summary>
        Public Property ToolTipWindowCornerRadius As Integer
            Get
                Return _ToolTipWindowCornerRadius
            End Get
            Set(value As Integer)
                _ToolTipWindowCornerRadius = value
                NotifyPropertyChanged("ToolTipWindowCornerRadius")
            End Set
        End Property

        ''' <summary>
        ''' Every colour has this pair: the Color property for code and bindings, and below it an
        ''' Argb string property that carries the value in XML. Changing an XmlElement name makes
        ''' files already written lose that colour on load, because it falls back to the field
        ''' default.
        ''' </summary>
        <Xml.Serialization.XmlIgnore()>
        Public Property ControlBackColor As Color
            Get
                Return _ControlBackColor
            End Get
            Set(value As Color)
                ' This setter stores any Color, including Color.Empty. The Argb setter below never
                ' stores an empty one.
                _ControlBackColor = value
                NotifyPropertyChanged("ControlBackColor")
            End Set
        End Property
        ''' <summary>
        ''' The element name matches the Color property so the file reads naturally. For example,
        ''' opaque RGB(226,235,246) is written as "226,235,246".
        ''' </summary>
        <Xml.Serialization.XmlElement("ControlBackColor")>
        Public Property ControlBackColorArgb As String
            Get
                ' An empty Color has A, R, G and B all 0 and is written as "0,0,0,0". fromArgb
                ' reads that back as transparent black, which is not IsEmpty, so the setter then
                ' stores it.
                Return toArgb(_ControlBackColor)
            End Get
            Set(value As String)
                ' Writes the field directly, so colours read from a file raise no PropertyChanged.
                ' Bound views learn of them only through later setter calls.
                Dim color = fromArgb(value)
                ' fromArgb returns an IsEmpty colour only when parsing fails or the part count is
                ' wrong. Real black, "0,0,0", is therefore stored, while bad text leaves the
                ' previous value, usually the field default.
                If Not color.IsEmpty Then
                    _ControlBackColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property ControlHeaderBackColor As Color
            Get
                Return _ControlHeaderBackColor
            End Get
            Set(value As Color)
                _ControlHeaderBackColor = value
                NotifyPropertyChanged("ControlHeaderBackColor")
            End Set
        End Property
        ''' <summary>
        ''' An element such as "255,228" has only two parts. fromArgb returns an empty Color without
        ''' logging, and WhiteSmoke stays.
        ''' </summary>
        <Xml.Serialization.XmlElement("ControlHeaderBackColor")>
        Public Property ControlHeaderBackColorArgb As String
            Get
                Return toArgb(_ControlHeaderBackColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _ControlHeaderBackColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property SettingLinkColor As Color
            Get
                Return _SettingLinkColor
            End Get
            Set(value As Color)
                _SettingLinkColor = value
                NotifyPropertyChanged("SettingLinkColor")
            End Set
        End Property
        ''' <summary>
        ''' A SettingLinkColor still at its Color.Blue default is written as "0,0,255".
        ''' </summary>
        <Xml.Serialization.XmlElement("SettingLinkColor")>
        Public Property SettingLinkColorArgb As String
            Get
                Return toArgb(_SettingLinkColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _SettingLinkColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property FlexGridBackColor As Color
            Get
                Return _FlexGridBackColor
            End Get
            Set(value As Color)
                _FlexGridBackColor = value
                NotifyPropertyChanged("FlexGridBackColor")
            End Set
        End Property
        ''' <summary>
        ''' The Beige default is written as "245,245,220". It reads back as an opaque colour with
        ''' those numbers but without the name.
        ''' </summary>
        <Xml.Serialization.XmlElement("FlexGridBackColor")>
        Public Property FlexGridBackColorArgb As String
            Get
                Return toArgb(_FlexGridBackColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _FlexGridBackColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property FlexGridForeColor As Color
            Get
                Return _FlexGridForeColor
            End Get
            Set(value As Color)
                _FlexGridForeColor = value
                NotifyPropertyChanged("FlexGridForeColor")
            End Set
        End Property
        ''' <summary>
        ''' Five parts, such as "255,0,0,0,0", match neither accepted count. Nothing is logged and
        ''' the field keeps its value.
        ''' </summary>
        <Xml.Serialization.XmlElement("FlexGridForeColor")>
        Public Property FlexGridForeColorArgb As String
            Get
                Return toArgb(_FlexGridForeColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _FlexGridForeColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property FlexGridHeaderBackColor As Color
            Get
                Return _FlexGridHeaderBackColor
            End Get
            Set(value As Color)
                _FlexGridHeaderBackColor = value
                NotifyPropertyChanged("FlexGridHeaderBackColor")
            End Set
        End Property
        ''' <summary>
        ''' The PaleGoldenrod default is written as "238,232,170".
        ''' </summary>
        <Xml.Serialization.XmlElement("FlexGridHeaderBackColor")>
        Public Property FlexGridHeaderBackColorArgb As String
            Get
                Return toArgb(_FlexGridHeaderBackColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _FlexGridHeaderBackColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property FlexGridHeaderSecondBackColor As Color
            Get
                Return _FlexGridHeaderSecondBackColor
            End Get
            Set(value As Color)
                _FlexGridHeaderSecondBackColor = value
                NotifyPropertyChanged("FlexGridHeaderSecondBackColor")
            End Set
        End Property
        ''' <summary>
        ''' The LightGoldenrodYellow default is written as "250,250,210".
        ''' </summary>
        <Xml.Serialization.XmlElement("FlexGridHeaderSecondBackColor")>
        Public Property FlexGridHeaderSecondBackColorArgb As String
            Get
                Return toArgb(_FlexGridHeaderSecondBackColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _FlexGridHeaderSecondBackColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property FlexGridHighlightBackColor As Color
            Get
                Return _FlexGridHighlightBackColor
            End Get
            Set(value As Color)
                _FlexGridHighlightBackColor = value
                NotifyPropertyChanged("FlexGridHighlightBackColor")
            End Set
        End Property
        ''' <summary>
        ''' A part above 255, as in "300,0,0", makes Color.FromArgb throw. fromArgb logs it at
        ''' Debug, and this setter leaves the field as it was.
        ''' </summary>
        <Xml.Serialization.XmlElement("FlexGridHighlightBackColor")>
        Public Property FlexGridHighlightBackColorArgb As String
            Get
                Return toArgb(_FlexGridHighlightBackColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _FlexGridHighlightBackColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property FlexGridHighlightForeColor As Color
            Get
                Return _FlexGridHighlightForeColor
            End Get
            Set(value As Color)
                _FlexGridHighlightForeColor = value
                NotifyPropertyChanged("FlexGridHighlightForeColor")
            End Set
        End Property
        ''' <summary>
        ''' Text that is not a number, such as "a,b,c", fails in CInt. It is logged the same way and
        ''' changes nothing.
        ''' </summary>
        <Xml.Serialization.XmlElement("FlexGridHighlightForeColor")>
        Public Property FlexGridHighlightForeColorArgb As String
            Get
                Return toArgb(_FlexGridHighlightForeColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _FlexGridHighlightForeColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property FlexGridFocusBackColor As Color
            Get
                Return _FlexGridFocusBackColor
            End Get
            Set(value As Color)
                _FlexGridFocusBackColor = value
                NotifyPropertyChanged("FlexGridFocusBackColor")
            End Set
        End Property
        ''' <summary>
        ''' An empty element gives the setter an empty string, which splits into one part. The field
        ''' keeps its value and nothing is logged.
        ''' </summary>
        <Xml.Serialization.XmlElement("FlexGridFocusBackColor")>
        Public Property FlexGridFocusBackColorArgb As String
            Get
                Return toArgb(_FlexGridFocusBackColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _FlexGridFocusBackColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property FlexGridFocusForeColor As Color
            Get
                Return _FlexGridFocusForeColor
            End Get
            Set(value As Color)
                _FlexGridFocusForeColor = value
                NotifyPropertyChanged("FlexGridFocusForeColor")
            End Set
        End Property
        ''' <summary>
        ''' A leading alpha of 255, as in "255,128,64,0", is read as opaque 128,64,0. The next save
        ''' writes it back as "128,64,0".
        ''' </summary>
        <Xml.Serialization.XmlElement("FlexGridFocusForeColor")>
        Public Property FlexGridFocusForeColorArgb As String
            Get
                Return toArgb(_FlexGridFocusForeColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _FlexGridFocusForeColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property FlexGridLabelBackColor As Color
            Get
                Return _FlexGridLabelBackColor
            End Get
            Set(value As Color)
                _FlexGridLabelBackColor = value
                NotifyPropertyChanged("FlexGridLabelBackColor")
            End Set
        End Property
        ''' <summary>
        ''' Every named preset overwrites this Info default. It survives in a deserialized instance
        ''' only when the file leaves this element out.
        ''' </summary>
        <Xml.Serialization.XmlElement("FlexGridLabelBackColor")>
        Public Property FlexGridLabelBackColorArgb As String
            Get
                Return toArgb(_FlexGridLabelBackColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _FlexGridLabelBackColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property FlexGridLabelForeColor As Color
            Get
                Return _FlexGridLabelForeColor
            End Get
            Set(value As Color)
                _FlexGridLabelForeColor = value
                NotifyPropertyChanged("FlexGridLabelForeColor")
            End Set
        End Property
        ''' <summary>
        ''' A negative part such as "-1,0,0" is out of range for Color.FromArgb, so it is logged and
        ''' ignored like any other bad number.
        ''' </summary>
        <Xml.Serialization.XmlElement("FlexGridLabelForeColor")>
        Public Property FlexGridLabelForeColorArgb As String
            Get
                Return toArgb(_FlexGridLabelForeColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _FlexGridLabelForeColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property PicBoxBackColor As Color
            Get
                Return _PicBoxBackColor
            End Get
            Set(value As Color)
                _PicBoxBackColor = value
                NotifyPropertyChanged("PicBoxBackColor")
            End Set
        End Property
        ''' <summary>
        ''' With three parts the numbers are read as red, green, blue, so "0,0,255" is blue and
        ''' "255,0,0" is red.
        ''' </summary>
        <Xml.Serialization.XmlElement("PicBoxBackColor")>
        Public Property PicBoxBackColorArgb As String
            Get
                Return toArgb(_PicBoxBackColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _PicBoxBackColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property PicBoxForeColor As Color
            Get
                Return _PicBoxForeColor
            End Get
            Set(value As Color)
                _PicBoxForeColor = value
                NotifyPropertyChanged("PicBoxForeColor")
            End Set
        End Property
        ''' <summary>
        ''' The Black default is written as "0,0,0". That is a valid colour, not the empty one, so
        ''' it reloads.
        ''' </summary>
        <Xml.Serialization.XmlElement("PicBoxForeColor")>
        Public Property PicBoxForeColorArgb As String
            Get
                Return toArgb(_PicBoxForeColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _PicBoxForeColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property PicBoxLinkColor As Color
            Get
                Return _PicBoxLinkColor
            End Get
            Set(value As Color)
                _PicBoxLinkColor = value
                NotifyPropertyChanged("PicBoxLinkColor")
            End Set
        End Property
        ''' <summary>
        ''' The DarkBlue default is written as "0,0,139".
        ''' </summary>
        <Xml.Serialization.XmlElement("PicBoxLinkColor")>
        Public Property PicBoxLinkColorArgb As String
            Get
                Return toArgb(_PicBoxLinkColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _PicBoxLinkColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property ChartsLabelBackColor As Color
            Get
                Return _ChartsLabelBackColor
            End Get
            Set(value As Color)
                _ChartsLabelBackColor = value
                NotifyPropertyChanged("ChartsLabelBackColor")
            End Set
        End Property
        ''' <summary>
        ''' Each element goes through its own setter, and fromArgb keeps errors inside, so one bad
        ''' colour in a file does not stop the others from loading.
        ''' </summary>
        <Xml.Serialization.XmlElement("ChartsLabelBackColor")>
        Public Property ChartsLabelBackColorArgb As String
            Get
                Return toArgb(_ChartsLabelBackColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _ChartsLabelBackColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property ChartsLabelForeColor As Color
            Get
                Return _ChartsLabelForeColor
            End Get
            Set(value As Color)
                _ChartsLabelForeColor = value
                NotifyPropertyChanged("ChartsLabelForeColor")
            End Set
        End Property
        ''' <summary>
        ''' Chart label text is 0,0,0 in every preset and in Case Else, so a preset file always
        ''' writes "0,0,0" here.
        ''' </summary>
        <Xml.Serialization.XmlElement("ChartsLabelForeColor")>
        Public Property ChartsLabelForeColorArgb As String
            Get
                Return toArgb(_ChartsLabelForeColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _ChartsLabelForeColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property TorrelioTextBoxToolBarInactiveColor As Color
            Get
                Return _TorrelioTextBoxToolBarInactiveColor
            End Get
            Set(value As Color)
                _TorrelioTextBoxToolBarInactiveColor = value
                NotifyPropertyChanged("TorrelioTextBoxToolBarInactiveColor")
            End Set
        End Property
        ''' <summary>
        ''' If a file writes this colour as "215,228,242", leaving out the alpha, it is read as
        ''' fully opaque, not at alpha 150.
        ''' </summary>
        <Xml.Serialization.XmlElement("TorrelioTextBoxToolBarInactiveColor")>
        Public Property TorrelioTextBoxToolBarInactiveColorArgb As String
            Get
                Return toArgb(_TorrelioTextBoxToolBarInactiveColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _TorrelioTextBoxToolBarInactiveColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property TorrelioTextBoxToolBarActiveStartColor As Color
            Get
                Return _TorrelioTextBoxToolBarActiveStartColor
            End Get
            Set(value As Color)
                _TorrelioTextBoxToolBarActiveStartColor = value
                NotifyPropertyChanged("TorrelioTextBoxToolBarActiveStartColor")
            End Set
        End Property
        ''' <summary>
        ''' Every preset writes this as "255,255,255", because opaque white drops the alpha part.
        ''' </summary>
        <Xml.Serialization.XmlElement("TorrelioTextBoxToolBarActiveStartColor")>
        Public Property TorrelioTextBoxToolBarActiveStartColorArgb As String
            Get
                Return toArgb(_TorrelioTextBoxToolBarActiveStartColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _TorrelioTextBoxToolBarActiveStartColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property TorrelioTextBoxToolBarActiveEndColor As Color
            Get
                Return _TorrelioTextBoxToolBarActiveEndColor
            End Get
            Set(value As Color)
                _TorrelioTextBoxToolBarActiveEndColor = value
                NotifyPropertyChanged("TorrelioTextBoxToolBarActiveEndColor")
            End Set
        End Property
        ''' <summary>
        ''' Every preset, and Case Else, writes "185,209,234" here.
        ''' </summary>
        <Xml.Serialization.XmlElement("TorrelioTextBoxToolBarActiveEndColor")>
        Public Property TorrelioTextBoxToolBarActiveEndColorArgb As String
            Get
                Return toArgb(_TorrelioTextBoxToolBarActiveEndColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _TorrelioTextBoxToolBarActiveEndColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property TorrelioTextBoxPointBackColor As Color
            Get
                Return _TorrelioTextBoxPointBackColor
            End Get
            Set(value As Color)
                _TorrelioTextBoxPointBackColor = value
                NotifyPropertyChanged("TorrelioTextBoxPointBackColor")
            End Set
        End Property
        <Xml.Serialization.XmlElement("TorrelioTextBoxPointBackColor")>
        Public Property TorrelioTextBoxPointBackColorArgb As String
            Get
                Return toArgb(_TorrelioTextBoxPointBackColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _TorrelioTextBoxPointBackColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property SuggestedRatingBackColor As Color
            Get
                Return _SuggestedRatingBackColor
            End Get
            Set(value As Color)
                _SuggestedRatingBackColor = value
                NotifyPropertyChanged("SuggestedRatingBackColor")
            End Set
        End Property
        <Xml.Serialization.XmlElement("SuggestedRatingBackColor")>
        Public Property SuggestedRatingBackColorArgb As String
            Get
                Return toArgb(_SuggestedRatingBackColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _SuggestedRatingBackColor = color
                End If
            End Set
        End Property


        <Xml.Serialization.XmlIgnore()>
        Public Property BoilerPlatesForeColor As Color
            Get
                Return _BoilerPlatesForeColor
            End Get
            Set(value As Color)
                _BoilerPlatesForeColor = value
                NotifyPropertyChanged("BoilerPlatesForeColor")
            End Set
        End Property
        ''' <summary>
        ''' Boiler-plate and document-list text is 0,0,0 in every preset, so a preset file always
        ''' writes "0,0,0" for both.
        ''' </summary>
        <Xml.Serialization.XmlElement("BoilerPlatesForeColor")>
        Public Property BoilerPlatesForeColorArgb As String
            Get
                Return toArgb(_BoilerPlatesForeColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _BoilerPlatesForeColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property BoilerPlatesEvenRowBackColor As Color
            Get
                Return _BoilerPlatesEvenRowBackColor
            End Get
            Set(value As Color)
                _BoilerPlatesEvenRowBackColor = value
                NotifyPropertyChanged("BoilerPlatesEvenRowBackColor")
            End Set
        End Property
        ''' <summary>
        ''' Even rows are white, 255,255,255, in Blue, Silver and Windows, and 240,240,240 in Black
        ''' and for unknown names.
        ''' </summary>
        <Xml.Serialization.XmlElement("BoilerPlatesEvenRowBackColor")>
        Public Property BoilerPlatesEvenRowBackColorArgb As String
            Get
                Return toArgb(_BoilerPlatesEvenRowBackColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _BoilerPlatesEvenRowBackColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property BoilerPlatesOddRowBackColor As Color
            Get
                Return _BoilerPlatesOddRowBackColor
            End Get
            Set(value As Color)
                _BoilerPlatesOddRowBackColor = value
                NotifyPropertyChanged("BoilerPlatesOddRowBackColor")
            End Set
        End Property
        ''' <summary>
        ''' The field default 255,239,239 differs from every preset's odd-row value, for example
        ''' 255,245,239 in Blue and Windows.
        ''' </summary>
        <Xml.Serialization.XmlElement("BoilerPlatesOddRowBackColor")>
        Public Property BoilerPlatesOddRowBackColorArgb As String
            Get
                Return toArgb(_BoilerPlatesOddRowBackColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _BoilerPlatesOddRowBackColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property DocListForeColor As Color
            Get
                Return _DocListForeColor
            End Get
            Set(value As Color)
                _DocListForeColor = value
                NotifyPropertyChanged("DocListForeColor")
            End Set
        End Property
        <Xml.Serialization.XmlElement("DocListForeColor")>
        Public Property DocListForeColorArgb As String
            Get
                Return toArgb(_DocListForeColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _DocListForeColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property DocListEvenRowBackColor As Color
            Get
                Return _DocListEvenRowBackColor
            End Get
            Set(value As Color)
                _DocListEvenRowBackColor = value
                NotifyPropertyChanged("DocListEvenRowBackColor")
            End Set
        End Property
        <Xml.Serialization.XmlElement("DocListEvenRowBackColor")>
        Public Property DocListEvenRowBackColorArgb As String
            Get
                Return toArgb(_DocListEvenRowBackColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _DocListEvenRowBackColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property DocListOddRowBackColor As Color
            Get
                Return _DocListOddRowBackColor
            End Get
            Set(value As Color)
                _DocListOddRowBackColor = value
                NotifyPropertyChanged("DocListOddRowBackColor")
            End Set
        End Property
        ''' <summary>
        ''' The field default 239,255,255 is what a file without this element yields. Blue and
        ''' Windows write "239,247,255" here.
        ''' </summary>
        <Xml.Serialization.XmlElement("DocListOddRowBackColor")>
        Public Property DocListOddRowBackColorArgb As String
            Get
                Return toArgb(_DocListOddRowBackColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _DocListOddRowBackColor = color
                End If
            End Set
        End Property

        <Xml.Serialization.XmlIgnore()>
        Public Property DocListHeaderBackColor As Color
            Get
                Return _DocListHeaderBackColor
            End Get
            Set(value As Color)
                _DocListHeaderBackColor = value
                NotifyPropertyChanged("DocListHeaderBackColor")
            End Set
        End Property
        <Xml.Serialization.XmlElement("DocListHeaderBackColor")>
        Public Property DocListHeaderBackColorArgb As String
            Get
                Return toArgb(_DocListHeaderBackColor)
            End Get
            Set(value As String)
                Dim color = fromArgb(value)
                If Not color.IsEmpty Then
                    _DocListHeaderBackColor = color
                End If
            End Set
        End Property


        ''' <summary>
        ''' FontSetting properties carry no XmlIgnore, so each one is written as its own element of
        ''' the scheme file.
        ''' </summary>
        Public Property FontMenu As FontSetting
            Get
                ' If a scheme is serialized with Nothing here, XmlSerializer writes no element, so
                ' the next load keeps the Segoe UI 8.25 default.
                Return _FontMenu
            End Get
            Set(value As FontSetting)
                ' Like the other font setters, this stores any value, Nothing included, and raises
                ' PropertyChanged for it.
                _FontMenu = value
                NotifyPropertyChanged("FontMenu")
            End Set
        End Property

        Public Property FontMenuCaption As FontSetting
            Get
                Return _FontMenuCaption
            End Get
            Set(value As FontSetting)
                _FontMenuCaption = value
                NotifyPropertyChanged("FontMenuCaption")
            End Set
        End Property

        Public Property FontTool As FontSetting
            Get
                Return _FontTool
            End Get
            Set(value As FontSetting)
                _FontTool = value
                NotifyPropertyChanged("FontTool")
            End Set
        End Property


        Public Property FontUserText As FontSetting
            Get
                Return _FontUserText
            End Get
            Set(value As FontSetting)
                _FontUserText = value
                NotifyPropertyChanged("FontUserText")
            End Set
        End Property


        Public Property FontFlexGrid As FontSetting
            Get
                Return _FontFlexGrid
            End Get
            Set(value As FontSetting)
                _FontFlexGrid = value
                NotifyPropertyChanged("FontFlexGrid")
            End Set
        End Property

        Public Property FontContent As FontSetting
            Get
                Return _FontContent
            End Get
            Set(value As FontSetting)
                _FontContent = value
                NotifyPropertyChanged("FontContent")
            End Set
        End Property


        ''' <summary>
        ''' Replaces this scheme's values with the user's file, if there is one. The path is
        ''' ColorSettingsFolder followed by "color_" + name + ".xml", for example "color_Blue.xml".
        ''' The folder text is joined as is, so it must end with a separator. A missing file leaves
        ''' everything unchanged and logs nothing.
        ''' </summary>
        Public Sub loadFromFile()
            ' Declared before the Try so that the Catch can still reach the reader and close it.
            Dim reader As StreamReader = Nothing
            Try
                ' saveInitial builds the path with the same three steps. A change to the naming
                ' must be made in both methods, or they stop using the same file.
                Dim ColorSchemaFileName = Constants.PathConstants.Instance().ColorSettingsFolder
                ColorSchemaFileName = ColorSchemaFileName + "color_"
                ' ToString on a String returns the same text, so a scheme named Silver ends in
                ' color_Silver.xml after the folder text.
                ColorSchemaFileName = ColorSchemaFileName + Me.ColorSchemaName.ToString() + ".xml"
                ' File.Exists returns False rather than throwing for an empty or malformed path,
                ' so such a path loads nothing.
                If File.Exists(ColorSchemaFileName) Then
                    ' Only opened when the file exists. A file that exists but cannot be opened or
                    ' parsed goes to the Catch below.
                    reader = New StreamReader(ColorSchemaFileName)
                    Dim userSettings As ColorUserSettings
                    ' The XmlSerializer(Type) constructor reuses its generated code after the
                    ' first call in a process, so building one per load stays cheap.
                    Dim x As New XmlSerializer(GetType(ColorUserSettings))
                    ' The file is read into a separate instance, and only the parts copied below
                    ' reach this one. VisualStyleC1Input and ColorSchemaName are not taken from
                    ' it.
                    userSettings = x.Deserialize(reader)
                    ' Closed before the copies so the file is not held open while they run.
                    reader.Close()

                    ' Deserialize returns Object. A file whose root element is not this type
                    ' throws before this point and lands in the Catch.
                    If Not IsNothing(userSettings) Then
                        'even though we will copy to the fields in the colormanager, still we need the schema style
                        Me.VisualStyle = userSettings.VisualStyle
                        If userSettings.VisualStyleCommandDock <> C1.Win.C1Command.VisualStyle.Custom Then
                            Me.VisualStyleCommandDock = userSettings.VisualStyleCommandDock
                        End If
                        ' Goes through the property setter, so bound views are told of the new
                        ' radius.
                        Me.ToolTipWindowCornerRadius = userSettings.ToolTipWindowCornerRadius

                        'set the schemaTyped colors to the colormanager
                        ColorManager.copyColors(userSettings, Me)
                        'set the customized fonts to the colormanager
                        ColorManager.copyFonts(userSettings, Me)
                    End If
                End If
            Catch ex As Exception
                ' Any failure, whether in opening, parsing or the copies, ends here and is logged
                ' only at Debug level. A failure after the style assignments leaves this instance
                ' partly updated.
                Logging.Logger.log(Me).Debug("could not deserialize colorsettings")
                ' The reader is still Nothing when the failure came before the file was opened,
                ' for example while building the path.
                If Not IsNothing(reader) Then
                    Try
                        ' Closing an already closed reader does no harm. That matters when the
                        ' failure came after the Close above.
                        reader.Close()
                    Catch ex1 As Exception
                        ' The inner Try keeps a failing Close from escaping the Catch.
                        Logging.Logger.log(Me).Debug("Could not close streamReader")
                    End Try
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Writes a freshly built preset for this scheme name, not the current values of this
        ''' instance, so changes made in memory are not saved here. An existing file with that name
        ''' is overwritten. A missing folder or any other failure is only logged.
        ''' </summary>
        Public Sub saveInitial()
            Try
                ' This path is built exactly as in loadFromFile, so the file written here is the
                ' one the next loadFromFile for this name reads.
                Dim ColorSchemaFileName = Constants.PathConstants.Instance().ColorSettingsFolder
                ColorSchemaFileName = ColorSchemaFileName + "color_"
                ColorSchemaFileName = ColorSchemaFileName + Me.ColorSchemaName.ToString() + ".xml"
                ' StreamWriter creates the file, or empties an existing one, as soon as it opens,
                ' before anything is serialized.
                Dim writer As StreamWriter = New StreamWriter(ColorSchemaFileName)
                Dim s As XmlSerializer = New XmlSerializer(GetType(ColorUserSettings))
                ' A new instance makes the file hold the preset colours and the default fonts and
                ' radius, whatever this instance now holds.
                Dim tmpColorSchema = New ColorUserSettings(Me.ColorSchemaName)
                ' Only public members without XmlIgnore are written: every Argb string,
                ' WindowStyle, the radius and the six fonts, each as a child element of the root.
                s.Serialize(writer, tmpColorSchema)
                ' Close flushes the buffered text. Until then the file may hold none of the
                ' scheme.
                writer.Close()
            Catch ex As Exception
                ' The message is the same whatever failed, so neither the path nor the exception
                ' appears in the log.
                Logging.Logger.log(Me).Debug("Could not export the file.")
            End Try
        End Sub


        ''' <summary>
        ''' Produces the text that fromArgb reads back. Alpha is written only when it is not 255,
        ''' giving "R,G,B" for opaque colours and "A,R,G,B" otherwise. For example, alpha 150 over
        ''' 215,228,242 gives "150,215,228,242". Named and system colours lose their names and keep
        ''' only their current numbers.
        ''' </summary>
        Private Function toArgb(ByVal color As Color) As String
            Dim s As String = ""
            ' Opaque colours skip the alpha. Color.Transparent, alpha 0 over 255,255,255,
            ' therefore comes out as "0,255,255,255".
            If (color.A <> 255) Then
                s = s + color.A.ToString() + ","
            End If
            ' Each component is a Byte, so ToString yields 0 to 255 with no group separators, and
            ' the comma split in fromArgb stays unambiguous.
            s = s + color.R.ToString() + ","
            s = s + color.G.ToString() + ","
            s = s + color.B.ToString()
            Return s
        End Function

        ''' <summary>
        ''' Accepts "R,G,B", read with alpha 255, or "A,R,G,B". Otherwise the result stays an empty
        ''' Color with all components 0. A wrong number of parts gives that result without logging.
        ''' Non-numeric parts, numbers outside 0 to 255 (which Color.FromArgb rejects) and Nothing
        ''' throw, and are logged at Debug.
        ''' </summary>
        Private Function fromArgb(ByVal input As String) As Color
            ' New Color() equals Color.Empty, whose IsEmpty is True. The Argb setters rely on that
            ' to tell a failed parse from real black.
            Dim color As Color = New Color()
            Dim values() As String
            Try
                ' Nothing throws here and goes to the Catch. An empty string yields a single part
                ' and reaches neither conversion.
                values = input.Split(",")
                ' The two counts are checked separately. Three parts always become an opaque
                ' colour, so an opaque value reads back unchanged from what toArgb wrote.
                If (values.Length = 3) Then
                    ' FromArgb is Shared, so calling it through the local variable does not read
                    ' that variable's value.
                    color = color.FromArgb(255, CInt(values(0)), CInt(values(1)), CInt(values(2)))
                End If
                ' The first of four parts is the alpha, matching the order toArgb writes.
                If (values.Length = 4) Then
                    ' For "150,215,228,242" this gives A=150, R=215, G=228, B=242.
                    color = color.FromArgb(CInt(values(0)), CInt(values(1)), CInt(values(2)), CInt(values(3)))

                End If
            Catch ex As Exception
                ' Appending Nothing to a String in Visual Basic yields the text alone, so the
                ' message is still logged when input is Nothing.
                Logging.Logger.log(Me).Debug("Could not parse value to color: " + input)
            End Try
            ' After a caught failure the colour is still the empty one, because the assignment
            ' happens only when FromArgb returns.
            Return color
        End Function

        ' Declare the PropertyChanged event.
        Public Event PropertyChanged(ByVal Sender As Object, ByVal E As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

        ' NotifyPropertyChanged will raise the PropertyChanged event,
        ' passing the source property that is being updated.
        Protected Sub NotifyPropertyChanged(ByVal propertyName As String)
            ' The name passed must equal the property name exactly, because bound views match on
            ' that string.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))

        End Sub
    End Class

End Namespace
