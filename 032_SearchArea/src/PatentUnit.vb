''' <summary>
''' Provides a lazily built, process-wide catalogue of measurement units, each with a base SI name
''' and a list of scaled sub-units. LoadUnits fills the shared dictionary once, choosing German or
''' English display names from the localisation setting. Both lookup functions call it first, so
''' callers need no separate initialisation step. Units are keyed by their lowercase internal name,
''' which is identical in both language branches, so GetUnit finds the same unit whatever the
''' display language. Unit owns its sub-units, and both nested types return their DisplayName from
''' ToString, so they show by name wherever they are turned into text.
''' </summary>
Public Class PatentUnit
    ''' <summary>
    ''' Shared cache; Nothing until the first LoadUnits call, and never replaced after that.
    ''' </summary>
    Protected Shared g_availableUnits As Dictionary(Of String, Unit)
    Public Shared Sub LoadUnits()
        ' Built only once: the language selected at the first call fixes the display names for the
        ' rest of the process, even if the selection changes later.
        If g_availableUnits Is Nothing Then
            Dim lst As New Dictionary(Of String, Unit)
            Dim u As Unit


            ' Any selection other than "DE" falls to the English branch.
            If (LngSelect.LocalisationDb.SelectedLng = "DE") Then

                u = AddUnit(lst, "lenght", "Länge", "meter")
                u.AddSubUnit("Kilometer", 3)
                u.AddSubUnit("Millimeter", -3)
                u.AddSubUnit("micrometer", -6)
                u.AddSubUnit("nanometer", -9)
                u.AddSubUnit("picometer", -12)
                ' Non-decimal units pair a multiplier with a power of ten, e.g. feet 3.048 and -1,
                ' read together as 0.3048 meters; metric prefixes give just the power, e.g. 3 for
                ' kilometer.
                u.AddSubUnit("feet", 3.048, -1)
                u.AddSubUnit("inch", 2.54, -2)

                u = AddUnit(lst, "freq", "Frequenz", "Hertz")
                u.AddSubUnit("Kilohertz", 3)
                u.AddSubUnit("Megahertz", 6)
                u.AddSubUnit("Gigahertz", 9)
                u.AddSubUnit("Terahertz", 12)
                u.AddSubUnit("Petahertz", 15)
                u.AddSubUnit("Exahertz", 18)
                u.AddSubUnit("Zettahertz", 21)
                u.AddSubUnit("Yottahertz", 24)

                u = AddUnit(lst, "weight", "Gewicht", "Gramm")
                u.AddSubUnit("Tonnen", 6)
                ' 9.0718474 with exponent 5 gives 907184.74 grams, one short ton.
                u.AddSubUnit("Englische tons", 9.0718474, 5)
                u.AddSubUnit("Kilogramm", 3)
                u.AddSubUnit("Milligramm", -3)
                u.AddSubUnit("Mikrogramm", -6)

                u = AddUnit(lst, "energ", "Energie", "Joule")
                u.AddSubUnit("Kilojoule", 3)
                u.AddSubUnit("Megajoule", 6)
                u.AddSubUnit("Gigajoule", 9)
                u.AddSubUnit("Kilowattstunden", 3.6, 6)
                u.AddSubUnit("Elektronenvolt", 1.602, -19)



                u = AddUnit(lst, "current", "Spannung", "Volt")
                u.AddSubUnit("Millivolt", -3)
                u.AddSubUnit("Kilovolt", 3)
                u.AddSubUnit("Megavolt", 6)

                ' Percent gets no sub-units.
                u = AddUnit(lst, "percent", "Prozent", "%")

            Else

                ' Internal names must stay identical to the German branch, since they are the
                ' dictionary keys that GetUnit looks up.
                u = AddUnit(lst, "lenght", "distance", "meter")
                u.AddSubUnit("kilometer", 3)
                u.AddSubUnit("millimeter", -3)
                u.AddSubUnit("micrometer", -6)
                u.AddSubUnit("nanometer", -9)
                u.AddSubUnit("picometer", -12)
                u.AddSubUnit("feet", 3.048, -1)
                u.AddSubUnit("inch", 2.54, -2)

                u = AddUnit(lst, "freq", "frequency", "hertz")
                u.AddSubUnit("kilohertz", 3)
                u.AddSubUnit("megahertz", 6)
                u.AddSubUnit("gigahertz", 9)
                u.AddSubUnit("terahertz", 12)
                u.AddSubUnit("petahertz", 15)
                u.AddSubUnit("exahertz", 18)
                u.AddSubUnit("cettahertz", 21)
                u.AddSubUnit("yottahertz", 24)

                u = AddUnit(lst, "weight", "weight", "grams")
                u.AddSubUnit("ton (1000 kg)", 6)
                u.AddSubUnit("tons", 9.0718474, 5)
                u.AddSubUnit("kilogram", 3)
                u.AddSubUnit("milligram", -3)
                u.AddSubUnit("mikrogram", -6)

                u = AddUnit(lst, "energ", "energy", "joules")
                u.AddSubUnit("kilojoules", 3)
                u.AddSubUnit("megajoules", 6)
                u.AddSubUnit("gigajoules", 9)
                u.AddSubUnit("kilo watt hour", 3.6, 6)
                u.AddSubUnit("elektron volts", 1.602, -19)


                u = AddUnit(lst, "current", "current", "volts")
                u.AddSubUnit("millivolts", -3)
                u.AddSubUnit("kilovolts", 3)
                u.AddSubUnit("megavolts", 6)

                u = AddUnit(lst, "percent", "percent", "%")

            End If
            ' Assigned only after the whole list is built, so the shared field never holds a
            ' partly filled dictionary.
            g_availableUnits = lst
        End If
    End Sub

    ''' <summary>
    ''' Creates a unit and registers it under its lowercased name; Dictionary.Add throws
    ''' ArgumentException if that key already exists. Returns the unit so the caller can follow with
    ''' AddSubUnit calls.
    ''' </summary>
    Private Shared Function AddUnit(ByVal list As Dictionary(Of String, Unit), ByVal name As String, ByVal displayname As String, ByVal siname As String) As Unit
        Dim u As New Unit()
        u.Name = name
        u.DisplayName = displayname
        u.siName = siname
        list.Add(name.ToLower, u)
        Return u
    End Function
    Public Shared Function GetAvailableUnits() As Unit()
        LoadUnits()
        ' Returns a new array on each call, so callers can reorder or change the array without
        ' touching the cache.
        Return g_availableUnits.Values.ToArray()
    End Function
    Public Shared Function GetUnit(ByVal unitname As String) As Unit
        LoadUnits()
        ' Lookup ignores case because keys are stored lowercased; a Nothing name throws
        ' NullReferenceException at ToLower.
        If g_availableUnits.ContainsKey(unitname.ToLower()) Then
            Return g_availableUnits(unitname.ToLower)
        End If
        ' Unknown names raise a general Exception rather than returning Nothing.
        Throw New Exception("Unit " + unitname + " was not found")
    End Function

    Partial Public Class Unit
        Public Name As String
        Public DisplayName As String
        Public siName As String
        ''' <summary>
        ''' Created per instance, so each unit owns its own sub-unit list.
        ''' </summary>
        Protected m_subUnits As List(Of SubUnit) = New List(Of SubUnit)
        Public Overrides Function ToString() As String
            Return DisplayName
        End Function
        ''' <summary>
        ''' Appends in call order with no duplicate check, so the order used in LoadUnits is the
        ''' order stored.
        ''' </summary>
        Public Sub AddSubUnit(ByVal displayName As String, ByVal f As Decimal, ByVal f10 As Integer)
            Dim u As New SubUnit()
            u.DisplayName = displayName
            u.f = f
            u.f10 = f10
            m_subUnits.Add(u)
        End Sub

    End Class
    Public Class SubUnit
        Public DisplayName As String
        Public f10 As Integer
        Public f As Decimal
        Public Overrides Function ToString() As String
            Return DisplayName
        End Function

    End Class

End Class
