' Keeps one shared, live color and font settings object and a name-keyed table of color schemes
' read from XML files in the color settings folder. loadAll must run first: it builds the five
' built-in schemes, loads each from file, tries to save initial files for built-ins whose file is
' missing, and adds any other "color_<name>.xml" file as an extra scheme. updateInstance then
' copies the chosen scheme into the shared object: visual style, tooltip corner radius, name, then
' every color and font property through reflection. saveInitialAll and updateInstance read
' built-in entries by key, so they fail until loadAll has filled the table.
Imports System.IO
Imports Torrelio.QuestTool.Constants

Namespace ToolSettings

    ''' <summary>
    ''' Class which handles the color managment regarding color schemes.
    ''' </summary>
    <Serializable()>
    Public Class ColorManager

#Region "Private variables"

        ''' <summary>
        ''' Created lazily by Instance with the Windows scheme name; updateInstance overwrites its
        ''' properties instead of replacing it, so any reference already handed out sees the new
        ''' scheme.
        ''' </summary>
        Private Shared _Instance As ColorSchemes.ColorUserSettings = Nothing

        ''' <summary>
        ''' Keyed by scheme name, such as "Blue" or a name taken from an extra file; filled only by
        ''' loadAll.
        ''' </summary>
        Private Shared _ColorSchemes As New Dictionary(Of String, ColorSchemes.ColorUserSettings)

#End Region

#Region "Instance"

        ''' <summary>
        ''' Private Constructor used for creating a singleton
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Gets the only instance of ColorUserSettings which is used to get/set color and font settings.
        ''' </summary>
        Public Shared Function Instance() As ColorSchemes.ColorUserSettings

            If IsNothing(_Instance) Then
                _Instance = New ColorSchemes.ColorUserSettings(ColorSchemes.ColorSchemaTypes.Windows.ToString)
            End If

            Return _Instance

        End Function

        ''' <summary>
        ''' Loads all colors and fonts from from the files.
        ''' </summary>
        Public Shared Sub loadAll()

            ' Clearing first lets loadAll be called again, since Dictionary.Add throws on a key
            ' that is already present.
            _ColorSchemes.Clear()

            _ColorSchemes.Add(ColorSchemes.ColorSchemaTypes.Windows.ToString,
                              New ColorSchemes.ColorUserSettings(ColorSchemes.ColorSchemaTypes.Windows.ToString))

            _ColorSchemes.Add(ColorSchemes.ColorSchemaTypes.Custom.ToString,
                              New ColorSchemes.ColorUserSettings(ColorSchemes.ColorSchemaTypes.Custom.ToString))

            _ColorSchemes.Add(ColorSchemes.ColorSchemaTypes.Blue.ToString,
                              New ColorSchemes.ColorUserSettings(ColorSchemes.ColorSchemaTypes.Blue.ToString))

            _ColorSchemes.Add(ColorSchemes.ColorSchemaTypes.Silver.ToString,
                              New ColorSchemes.ColorUserSettings(ColorSchemes.ColorSchemaTypes.Silver.ToString))

            _ColorSchemes.Add(ColorSchemes.ColorSchemaTypes.Black.ToString,
                              New ColorSchemes.ColorUserSettings(ColorSchemes.ColorSchemaTypes.Black.ToString))


            ' Each built-in loads only after all five have been added, so every lookup by key here
            ' succeeds.
            _ColorSchemes(ColorSchemes.ColorSchemaTypes.Windows.ToString).loadFromFile()
            _ColorSchemes(ColorSchemes.ColorSchemaTypes.Custom.ToString).loadFromFile()
            _ColorSchemes(ColorSchemes.ColorSchemaTypes.Blue.ToString).loadFromFile()
            _ColorSchemes(ColorSchemes.ColorSchemaTypes.Silver.ToString).loadFromFile()
            _ColorSchemes(ColorSchemes.ColorSchemaTypes.Black.ToString).loadFromFile()


            Dim colorSchemaSettingsFolder As New DirectoryInfo(PathConstants.Instance.ColorSettingsFolder)

            If Not IsNothing(colorSchemaSettingsFolder) AndAlso colorSchemaSettingsFolder.Exists Then

                For Each schemaEntry As KeyValuePair(Of String, ColorSchemes.ColorUserSettings) In _ColorSchemes

                    ' Plain concatenation, so ColorSettingsFolder must end with a path separator;
                    ' for the Blue scheme this gives "<folder>color_Blue.xml".
                    Dim filePath As String = PathConstants.Instance.ColorSettingsFolder & "color_"

                    filePath &= schemaEntry.Key & ".xml"

                    If Not File.Exists(filePath) Then
                        'Missing schema, try to save the initial color schema.
                        schemaEntry.Value.saveInitial()
                    End If

                Next schemaEntry

            End If

            ' The second pass finds files for schemes beyond the built-ins; built-in names are
            ' skipped by the ContainsKey test, so the settings loaded above are kept.
            If Not IsNothing(colorSchemaSettingsFolder) AndAlso colorSchemaSettingsFolder.Exists Then

                Dim colorSchemaFiles() As FileInfo = colorSchemaSettingsFolder.GetFiles("color_*.xml", SearchOption.TopDirectoryOnly)

                For Each colorSchemaFile As FileInfo In colorSchemaFiles
                    ' Example: "color_Ocean.xml" becomes "Ocean.xml" after the prefix is cut, then
                    ' "Ocean" after the text from ".xml" onward is cut.
                    Dim schemaName As String = colorSchemaFile.Name.Substring("color_".Length)
                    schemaName = schemaName.Substring(0, schemaName.IndexOf(".xml"))

                    If Not _ColorSchemes.ContainsKey(schemaName) Then

                        Dim newColorSchema As New ColorSchemes.ColorUserSettings(schemaName)
                        newColorSchema.loadFromFile()
                        _ColorSchemes.Add(schemaName, newColorSchema)

                    End If
                Next

            End If

        End Sub

        ''' <summary>
        ''' Saves all initial colors and fonts from the files.
        ''' </summary>
        Public Shared Sub saveInitialAll()

            ' Covers only the five built-ins; extra schemes found on disk are not written here.
            _ColorSchemes(ColorSchemes.ColorSchemaTypes.Windows.ToString).saveInitial()
            _ColorSchemes(ColorSchemes.ColorSchemaTypes.Custom.ToString).saveInitial()
            _ColorSchemes(ColorSchemes.ColorSchemaTypes.Blue.ToString).saveInitial()
            _ColorSchemes(ColorSchemes.ColorSchemaTypes.Silver.ToString).saveInitial()
            _ColorSchemes(ColorSchemes.ColorSchemaTypes.Black.ToString).saveInitial()

        End Sub

        ''' <summary>
        ''' Updates the color schema of the singleton.
        ''' </summary>
        ''' <param name="colorSchemaName">Name of the color schema.</param>
        Public Shared Sub updateInstance(colorSchemaName As String)

            ' Unknown names fall back to Windows, so updateInstance("Ocean") with no Ocean file
            ' applies the Windows scheme; this lookup throws if loadAll has not run.
            Dim colorSchema As ColorSchemes.ColorUserSettings =
                _ColorSchemes(ColorSchemes.ColorSchemaTypes.Windows.ToString)

            If _ColorSchemes.ContainsKey(colorSchemaName) Then
                colorSchema = _ColorSchemes(colorSchemaName)
            End If

            ' Values are copied into the existing shared object rather than assigning the scheme
            ' itself, so later edits to the shared settings do not alter the stored scheme.
            ColorManager.Instance.VisualStyle = colorSchema.VisualStyle

            ColorManager.Instance.ToolTipWindowCornerRadius = colorSchema.ToolTipWindowCornerRadius

            ColorManager.Instance.ColorSchemaName = colorSchema.ColorSchemaName

            copyColors(colorSchema, ColorManager.Instance)
            copyFonts(colorSchema, ColorManager.Instance)

        End Sub

        ''' <summary>
        ''' Gets the name of all loaded color schemes.
        ''' </summary>
        ''' <returns>Loaded color schema names.</returns>
        Public Shared Function getLoadedColorSchemeNames() As List(Of String)

            ' A new list is returned, so changes the caller makes to it leave the scheme table
            ' untouched.
            Dim loadedSchemeNames As New List(Of String)

            For Each colorCheme As KeyValuePair(Of String, ColorSchemes.ColorUserSettings) In _ColorSchemes
                loadedSchemeNames.Add(colorCheme.Key)
            Next colorCheme

            Return loadedSchemeNames

        End Function

#End Region

#Region "Copy colors and fonts"

        ''' <summary>
        ''' Copy all colors from one ColorUserSettings to another.
        ''' </summary>
        ''' <param name="fromObj">Color schema to get values from.</param>
        ''' <param name="toObj">Color schema to set values in.</param>
        Public Shared Sub copyColors(fromObj As ColorSchemes.ColorUserSettings, toObj As ColorSchemes.ColorUserSettings)

            ' Properties come from fromObj's runtime type; toObj must expose the same properties
            ' for SetValue to succeed.
            Dim t As Type = fromObj.GetType

            Dim props() As Reflection.PropertyInfo

            props = t.GetProperties

            Dim colorProperyColl As New List(Of Reflection.PropertyInfo)

            For Each propInfo As Reflection.PropertyInfo In props
                ' Only properties of type Color are copied, and those whose names end in "Argb"
                ' are left out even when they are Color-typed.
                If propInfo.PropertyType.Equals(GetType(Drawing.Color)) AndAlso
                        Not propInfo.Name.EndsWith("Argb") Then
                    colorProperyColl.Add(propInfo)
                End If
            Next propInfo

            For Each propInfo As Reflection.PropertyInfo In colorProperyColl

                ' Nothing as the index argument reads a non-indexed property; a Color value is
                ' copied as a value, so the two objects do not share it.
                Dim val As Object = propInfo.GetValue(fromObj, Nothing)
                propInfo.SetValue(toObj, val, Nothing)

            Next

        End Sub

        ''' <summary>
        ''' Copy all fonts from one ColorUserSettings to another.
        ''' </summary>
        ''' <param name="fromObj">Color schema to get fonts from.</param>
        ''' <param name="toObj">Color schema to set font in.</param>
        Public Shared Sub copyFonts(fromObj As ColorSchemes.ColorUserSettings, toObj As ColorSchemes.ColorUserSettings)

            Dim t As Type = fromObj.GetType

            Dim props() As Reflection.PropertyInfo

            props = t.GetProperties

            Dim fontPropertyColl As New List(Of Reflection.PropertyInfo)

            For Each propInfo As Reflection.PropertyInfo In props
                If propInfo.PropertyType.Equals(GetType(ColorSchemes.FontSetting)) Then
                    fontPropertyColl.Add(propInfo)
                End If
            Next propInfo

            For Each propInfo As Reflection.PropertyInfo In fontPropertyColl

                ' The target's existing FontSetting objects are changed in place, so the target
                ' property must already hold an instance, and only FontName and FontSize are
                ' copied.
                Dim fromFont As ColorSchemes.FontSetting = DirectCast(propInfo.GetValue(fromObj, Nothing), ColorSchemes.FontSetting)
                Dim toFont As ColorSchemes.FontSetting = DirectCast(propInfo.GetValue(toObj, Nothing), ColorSchemes.FontSetting)

                toFont.FontName = fromFont.FontName
                toFont.FontSize = fromFont.FontSize

            Next

        End Sub

#End Region

    End Class

End Namespace
