''' <summary>
''' Collects the channels of one run and writes them as the monitor's result document: one result
''' per AddValue, then the text.
''' </summary>
Public Class XMLReturn

    ''' <summary>
    ''' Each member's name is written as the text of the "unit" element, so renaming a member
    ''' changes the output.
    ''' </summary>
    Public Enum eUnit
        BytesBandwidth
        TimeSeconds
        TimeResponse
        Count
        Percent
    End Enum

    ''' <summary>
    ''' The notset value leaves the volumeSize element out, and any other member is written by its
    ''' name.
    ''' </summary>
    Public Enum eVolumeSize
        notset
        MegaByte
    End Enum

    Public Enum eSpeedSize
        notset
        MegaBit
    End Enum

    Public Enum eSpeedTime
        notset
    End Enum

    ''' <summary>
    ''' Written by name into the "mode" element.
    ''' </summary>
    Public Enum eMode
        Absolute
        Difference
    End Enum

    ''' <summary>
    ''' Yes is written as "1" and any other value as "0", as are eShowTable and eWarning.
    ''' </summary>
    Public Enum eShowChart
        Yes
        No
    End Enum

    Public Enum eShowTable
        Yes
        No
    End Enum

    Public Enum eWarning
        No
        Yes
    End Enum

    ''' <summary>
    ''' NotSet leaves the decimalMode element out, while Auto and All are written by name.
    ''' </summary>
    Public Enum eDecimalMode
        NotSet
        Auto
        All
    End Enum

    ''' <summary>
    ''' Each inner list is one result, and its pairs are written in the order they were added, so
    ''' the output's element order follows AddValue.
    ''' </summary>
    Private ReadOnly _results As New List(Of List(Of KeyValuePair(Of String, String)))
    ''' <summary>
    ''' Written even when empty, as an empty text element after all the results.
    ''' </summary>
    Private _text As String = ""

    Public Sub AddValue(channel As String, value As String, isInteger As Boolean, unit As eUnit, volumeSize As eVolumeSize, speedSize As eSpeedSize, speedTime As eSpeedTime, mode As eMode, showChart As eShowChart, showTable As eShowTable, warning As eWarning)
        ' Passes an empty custom unit and NotSet, so neither customUnit nor decimalMode is
        ' written.
        AddValue(channel, value, isInteger, unit, "", volumeSize, speedSize, speedTime, mode, showChart, showTable, warning, eDecimalMode.NotSet)
    End Sub

    Public Sub AddValue(channel As String, value As String, isInteger As Boolean, unit As eUnit, volumeSize As eVolumeSize, speedSize As eSpeedSize, speedTime As eSpeedTime, mode As eMode, showChart As eShowChart, showTable As eShowTable, warning As eWarning, decimalMode As eDecimalMode)
        AddValue(channel, value, isInteger, unit, "", volumeSize, speedSize, speedTime, mode, showChart, showTable, warning, decimalMode)
    End Sub

    ''' <summary>
    ''' Adds one result. isInteger False writes the value as a float; the size, speed and decimal
    ''' options are written only when set.
    ''' </summary>
    Public Sub AddValue(channel As String, value As String, isInteger As Boolean, unit As eUnit, customUnit As String, volumeSize As eVolumeSize, speedSize As eSpeedSize, speedTime As eSpeedTime, mode As eMode, showChart As eShowChart, showTable As eShowTable, warning As eWarning, decimalMode As eDecimalMode)
        Dim result As New List(Of KeyValuePair(Of String, String))
        Dim add = Sub(name As String, text As String) result.Add(New KeyValuePair(Of String, String)(name, text))
        add("channel", channel)
        add("value", value)
        add("unit", unit.ToString())
        ' VB compares Nothing as equal to "", so a Nothing custom unit is also left out.
        If customUnit <> "" Then add("customUnit", customUnit)
        If volumeSize <> eVolumeSize.notset Then add("volumeSize", volumeSize.ToString())
        If speedSize <> eSpeedSize.notset Then add("speedSize", speedSize.ToString())
        If speedTime <> eSpeedTime.notset Then add("speedTime", speedTime.ToString())
        add("mode", mode.ToString())
        ' The flag is inverted: isInteger True writes float "0".
        add("float", If(isInteger, "0", "1"))
        add("showChart", If(showChart = eShowChart.Yes, "1", "0"))
        add("showTable", If(showTable = eShowTable.Yes, "1", "0"))
        add("warning", If(warning = eWarning.Yes, "1", "0"))
        If decimalMode <> eDecimalMode.NotSet Then add("decimalMode", decimalMode.ToString())
        _results.Add(result)
    End Sub

    Public Sub SetText(text As String)
        ' Only the last call counts.
        _text = text
    End Sub

    ''' <summary>
    ''' The results are not cleared, so a second call writes them all again. For example, two
    ''' AddValue calls give two result elements followed by one text element.
    ''' </summary>
    Public Sub WriteValues()
        Dim settings As New XmlWriterSettings With {.OmitXmlDeclaration = True, .Indent = True}
        Using writer = XmlWriter.Create(Console.Out, settings)
            writer.WriteStartElement("prtg")
            For Each result In _results
                writer.WriteStartElement("result")
                For Each element In result
                    writer.WriteElementString(element.Key, element.Value)
                Next
                writer.WriteEndElement()
            Next
            writer.WriteElementString("text", _text)
            writer.WriteEndElement()
        End Using
        Console.WriteLine()
    End Sub

End Class
