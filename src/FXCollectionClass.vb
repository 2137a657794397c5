''' <summary>
''' One effect. It is applied to at most one stream at a time; UpdateFXSettings sets its current
''' parameters on that stream's effect and does nothing while it is not applied.
''' </summary>
Public MustInherit Class FXClass
    ''' <summary>
    ''' Only read by FXCollectionClass.StreamApplyFX, so changing it takes effect on the next
    ''' StreamApplyFX or StreamRestartFX.
    ''' </summary>
    Public Enabled As Boolean = False
    ''' <summary>
    ''' 0 means not applied; SetParameters and the overriding UpdateFXSettings methods do nothing
    ''' while it is 0.
    ''' </summary>
    Protected Stream As Integer
    ''' <summary>
    ''' Handles BASS returned for this effect on Stream. The single-effect types hold at most one;
    ''' FXEQClass holds one per preset band.
    ''' </summary>
    Protected FXHandles As New List(Of Integer)

    Public MustOverride Sub UpdateFXSettings()
    Friend MustOverride Sub SaveSettings(ByVal w As Xml.XmlTextWriter, ByVal Name As String)
    Friend MustOverride Sub LoadSetting(ByVal Setting As String, ByVal r As Xml.XmlTextReader)

    ''' <summary>
    ''' Stream is set before UpdateFXSettings because that call exits while Stream is 0.
    ''' </summary>
    Friend Sub Apply(ByVal wStream As Integer)
        Stream = wStream
        UpdateFXSettings()
    End Sub

    ''' <summary>
    ''' Needs Stream to still hold the channel the handles belong to, which is why Remove calls this
    ''' before clearing Stream.
    ''' </summary>
    Protected Overridable Sub RemoveHandles()
        For Each h As Integer In FXHandles
            BASS_ChannelRemoveFX(Stream, h)
        Next
        FXHandles.Clear()
    End Sub

    Friend Sub Remove()
        RemoveHandles()
        Stream = 0
    End Sub

    ''' <summary>Sets the parameters on the stream's single effect of this type, adding it first.</summary>
    Protected Sub SetParameters(ByVal FXType As Integer, ByVal Params As Object)
        If Stream = 0 Then Exit Sub
        ' The effect is added only on the first call after Apply, and later calls reuse
        ' FXHandles(0), so changing parameters never stacks a second effect.
        If FXHandles.Count = 0 Then FXHandles.Add(BASS_ChannelSetFX(Stream, FXType, 0))
        BASS_FXSetParameters(FXHandles(0), Params)
    End Sub
End Class

Public Class FXDelayClass
    Inherits FXClass
    ''' <summary>
    ''' Saving writes only the left delay as Time, and loading sets both sides from it, so the
    ''' stored delay is always symmetric.
    ''' </summary>
    Public sfLeftDelay As Single = 300 'ms
    Public sfRightDelay As Single = 300
    Public sfWetDryMix As Single = 30

    Public Overrides Sub UpdateFXSettings()
        ' Feedback is fixed at 50 and is not saved.
        SetParameters(BASS_FX_DX8_ECHO, New BASS_DX8_ECHO With {.fWetDryMix = sfWetDryMix, .fFeedback = 50, .fLeftDelay = sfLeftDelay, .fRightDelay = sfRightDelay})
    End Sub

    Friend Overrides Sub SaveSettings(ByVal w As Xml.XmlTextWriter, ByVal Name As String)
        w.WriteElementString(Name & ".Time", CStr(sfLeftDelay))
        w.WriteElementString(Name & ".Mix", CStr(sfWetDryMix))
    End Sub

    Friend Overrides Sub LoadSetting(ByVal Setting As String, ByVal r As Xml.XmlTextReader)
        ' Setting arrives lowercased from FXCollectionClass.LoadSettings, so cases are matched in
        ' lowercase.
        Select Case Setting
            Case "time" : sfLeftDelay = ReadFloat(r) : sfRightDelay = sfLeftDelay
            Case "mix" : sfWetDryMix = ReadFloat(r)
        End Select
    End Sub
End Class

Public Class FXReverbClass
    Inherits FXClass
    Public sfReverbTime As Single = 1000 'ms
    Public sfReverbMix As Single = -10 'dB

    Public Overrides Sub UpdateFXSettings()
        ' The high-frequency ratio is fixed and not saved.
        SetParameters(BASS_FX_DX8_REVERB, New BASS_DX8_REVERB With {.fReverbMix = sfReverbMix, .fReverbTime = sfReverbTime, .fHighFreqRTRatio = 0.001})
    End Sub

    Friend Overrides Sub SaveSettings(ByVal w As Xml.XmlTextWriter, ByVal Name As String)
        w.WriteElementString(Name & ".Time", CStr(sfReverbTime))
        w.WriteElementString(Name & ".Mix", CStr(sfReverbMix))
    End Sub

    Friend Overrides Sub LoadSetting(ByVal Setting As String, ByVal r As Xml.XmlTextReader)
        Select Case Setting
            Case "time" : sfReverbTime = ReadFloat(r)
            Case "mix" : sfReverbMix = ReadFloat(r)
        End Select
    End Sub
End Class

''' <summary>One parametric EQ band at a low centre that cuts the bass by sfGain dB.</summary>
Public Class FXBassReductionClass
    Inherits FXClass
    Public sfGain As Single = -6 'dB

    Public Overrides Sub UpdateFXSettings()
        ' The centre and bandwidth are fixed, so only the gain is a setting.
        SetParameters(BASS_FX_DX8_PARAMEQ, New BASS_DX8_PARAMEQ With {.fCenter = 100, .fBandwidth = 18, .fGain = sfGain})
    End Sub

    Friend Overrides Sub SaveSettings(ByVal w As Xml.XmlTextWriter, ByVal Name As String)
        w.WriteElementString(Name & ".Gain", CStr(sfGain))
    End Sub

    Friend Overrides Sub LoadSetting(ByVal Setting As String, ByVal r As Xml.XmlTextReader)
        If Setting = "gain" Then sfGain = ReadFloat(r)
    End Sub
End Class

''' <summary>The VoiceRemoval DSP: each side less sFactor percent of the other.</summary>
Public Class FXVoiceReductionClass
    Inherits FXClass
    ''' <summary>
    ''' Passed as the DSP's user value: 100 subtracts all of the other side and 0 leaves the audio
    ''' as it is.
    ''' </summary>
    Public sFactor As Integer = 0

    Public Overrides Sub UpdateFXSettings()
        If Stream = 0 Then Exit Sub
        ' This is a DSP rather than an FX, so the old one is removed before adding. The user value
        ' is fixed when it is added, so a new sFactor needs another UpdateFXSettings call.
        RemoveHandles()
        FXHandles.Add(BASS_ChannelSetDSP(Stream, get_VoiceRemovalDSP_memaddress(), sFactor, 0))
    End Sub

    ''' <summary>
    ''' DSP handles must be removed with BASS_ChannelRemoveDSP, not BASS_ChannelRemoveFX.
    ''' </summary>
    Protected Overrides Sub RemoveHandles()
        For Each h As Integer In FXHandles
            BASS_ChannelRemoveDSP(Stream, h)
        Next
        FXHandles.Clear()
    End Sub

    Friend Overrides Sub SaveSettings(ByVal w As Xml.XmlTextWriter, ByVal Name As String)
        w.WriteElementString(Name & ".Factor", CStr(sFactor))
    End Sub

    Friend Overrides Sub LoadSetting(ByVal Setting As String, ByVal r As Xml.XmlTextReader)
        ' CInt rounds, so 33.6 loads as 34.
        If Setting = "factor" Then sFactor = CInt(ReadFloat(r))
    End Sub
End Class

''' <summary>
''' A preset file (EQPresetsPath\&lt;EQType&gt;\&lt;name&gt;) lists bands as
''' &lt;Band Center="Hz" Bandwidth="semitones" Gain="dB" /&gt;; each band is applied with its gain
''' scaled by sLevel / 12.
''' </summary>
Public Class FXEQClass
    Inherits FXClass
    ''' <summary>
    ''' ToString gives the folder name under EQPresetsPath, Voice or Music.
    ''' </summary>
    Public Enum EQTypeEnum
        Voice
        Music
    End Enum
    ''' <summary>
    ''' Listed first by GetFXPresetsList; choosing it applies no bands.
    ''' </summary>
    Public Const EmptyPresetName As String = "(none)"
    Public EQType As EQTypeEnum = EQTypeEnum.Voice
    Public sPresetName As String = EmptyPresetName
    Public sLevel As Integer = 12

    Private Function PresetsFolder() As String
        Return UTIL_GetAbsolutePath(My.Settings.EQPresetsPath) & "\" & EQType.ToString()
    End Function

    ''' <summary>
    ''' Holds file names only, not paths. UpdateFXSettings joins the chosen name back onto
    ''' PresetsFolder.
    ''' </summary>
    Public Function GetFXPresetsList() As Collection
        Dim list As New Collection
        list.Add(EmptyPresetName)
        If IO.Directory.Exists(PresetsFolder()) Then
            For Each f As String In IO.Directory.GetFiles(PresetsFolder(), "*.xml")
                list.Add(IO.Path.GetFileName(f))
            Next
        End If
        Return list
    End Function

    Public Overrides Sub UpdateFXSettings()
        If Stream = 0 Then Exit Sub
        ' The old bands are removed first, so a new preset replaces the previous one rather than
        ' adding to it.
        RemoveHandles()
        Dim file As String = PresetsFolder() & "\" & sPresetName
        ' With no preset, or a missing file, the EQ stays removed and nothing is applied.
        If sPresetName = "" OrElse sPresetName = EmptyPresetName OrElse Not IO.File.Exists(file) Then Exit Sub
        Dim r As New Xml.XmlTextReader(file)
        While r.Read
            ' Band elements are found at any depth and matched case-insensitively. Each band gets
            ' its own PARAMEQ effect.
            If r.NodeType = Xml.XmlNodeType.Element AndAlso LCase(r.Name) = "band" Then
                Dim h As Integer = BASS_ChannelSetFX(Stream, BASS_FX_DX8_PARAMEQ, 0)
                FXHandles.Add(h)
                ' Gain is scaled by sLevel / 12: a 6 dB band at sLevel 6 gives 3 dB, 12 keeps the
                ' file's value and 0 flattens it. A missing attribute reads as 0.
                BASS_FXSetParameters(h, New BASS_DX8_PARAMEQ With {.fCenter = Val(r.GetAttribute("Center")), .fBandwidth = Val(r.GetAttribute("Bandwidth")), .fGain = Val(r.GetAttribute("Gain")) * sLevel / 12})
            End If
        End While
        r.Close()
    End Sub

    Friend Overrides Sub SaveSettings(ByVal w As Xml.XmlTextWriter, ByVal Name As String)
        w.WriteElementString(Name & ".Preset", sPresetName)
        w.WriteElementString(Name & ".Level", CStr(sLevel))
    End Sub

    Friend Overrides Sub LoadSetting(ByVal Setting As String, ByVal r As Xml.XmlTextReader)
        Select Case Setting
            Case "preset" : sPresetName = r.ReadString
            Case "level" : sLevel = CInt(ReadFloat(r))
        End Select
    End Sub
End Class

''' <summary>
''' The effects of one channel (voice or music), applied to one stream at a time.
''' </summary>
Public Class FXCollectionClass
    Public EQ As New FXEQClass
    Public Delay As New FXDelayClass
    Public Reverb As New FXReverbClass
    Public BassReduction As New FXBassReductionClass
    Public VoiceReduction As New FXVoiceReductionClass
    ''' <summary>
    ''' The stream last given to StreamApplyFX, and 0 after StreamRemoveFX, so StreamRestartFX knows
    ''' whether there is anything to reapply.
    ''' </summary>
    Private wStream As Integer

    Private Function AllFX() As Dictionary(Of String, FXClass)
        ' A new dictionary is built on each call. Its keys are the element-name prefixes that
        ' SaveSettings writes and LoadSettings matches, for example Reverb.Mix.
        Return New Dictionary(Of String, FXClass) From {{"EQ", EQ}, {"Delay", Delay}, {"Reverb", Reverb}, {"BassReduction", BassReduction}, {"VoiceReduction", VoiceReduction}}
    End Function

    Public Sub StreamApplyFX(ByVal Stream As Integer)
        ' The effects are removed from the previous stream before anything is added, so one
        ' collection never feeds two streams.
        StreamRemoveFX()
        wStream = Stream
        For Each fx As FXClass In AllFX().Values
            If fx.Enabled Then fx.Apply(Stream)
        Next
    End Sub

    Public Sub StreamRemoveFX()
        ' Every effect is removed, enabled or not; for an effect that was never applied, FXHandles
        ' is empty and nothing is called.
        For Each fx As FXClass In AllFX().Values
            fx.Remove()
        Next
        wStream = 0
    End Sub

    Public Sub StreamRestartFX()
        ' Re-applies after settings or Enabled flags change, for example after a preset is loaded;
        ' it does nothing while no stream is applied.
        If wStream <> 0 Then StreamApplyFX(wStream)
    End Sub

    Public Sub SaveSettings(ByVal xmlObj As Xml.XmlTextWriter)
        For Each fx As KeyValuePair(Of String, FXClass) In AllFX()
            ' Writes for example Reverb.Enabled, followed by that effect's own elements, such as
            ' Reverb.Time and Reverb.Mix.
            xmlObj.WriteElementString(fx.Key & ".Enabled", CStr(fx.Value.Enabled))
            fx.Value.SaveSettings(xmlObj, fx.Key)
        Next
    End Sub

    ''' <summary>Reads "Name.Setting" elements until the end element named EndElementString.</summary>
    Public Sub LoadSettings(ByVal xmlObj As Xml.XmlTextReader, ByVal EndElementString As String)
        Dim list As Dictionary(Of String, FXClass) = AllFX()
        Do While xmlObj.Read
            If xmlObj.NodeType = Xml.XmlNodeType.Element Then
                ' Reverb.Mix becomes {"reverb", "mix"}; names with no dot or more than one dot
                ' match no effect.
                Dim parts() As String = Split(LCase(xmlObj.Name), ".")
                For Each fx As KeyValuePair(Of String, FXClass) In list
                    If parts.Length = 2 AndAlso parts(0) = LCase(fx.Key) Then
                        ' Enabled is handled here, and every other setting name is passed to the
                        ' effect, which ignores the ones it does not know.
                        If parts(1) = "enabled" Then fx.Value.Enabled = ReadBoolean(xmlObj) Else fx.Value.LoadSetting(parts(1), xmlObj)
                    End If
                Next
            ElseIf xmlObj.NodeType = Xml.XmlNodeType.EndElement AndAlso LCase(xmlObj.Name) = LCase(EndElementString) Then
                Exit Do
            End If
        Loop
    End Sub

    Public Function SaveSettingsToFile(ByVal FileName As String) As Boolean
        Dim w As Xml.XmlTextWriter
        Try
            ' Only a failure to create the file returns False.
            w = New Xml.XmlTextWriter(FileName, System.Text.Encoding.UTF8)
        Catch ex As Exception
            Return False
        End Try
        w.Formatting = Xml.Formatting.Indented
        w.WriteStartDocument()
        w.WriteStartElement("FX")
        SaveSettings(w)
        w.WriteEndElement()
        w.WriteEndDocument()
        w.Close()
        Return True
    End Function

    Public Function LoadSettingsFromFile(ByVal FileName As String) As Boolean
        Dim r As Xml.XmlTextReader
        Try
            r = New Xml.XmlTextReader(FileName)
            ' With no resolver, external resources named in the file are not fetched.
            r.XmlResolver = Nothing
            ' Moves to the root element, whose name becomes the end element LoadSettings waits
            ' for, so any root name loads.
            r.MoveToContent()
        Catch ex As Exception
            Return False
        End Try
        LoadSettings(r, r.Name)
        r.Close()
        Return True
    End Function
End Class
