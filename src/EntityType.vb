''' <summary>
''' Describes one vehicle type: its category, type string, dates, texture choices and a named slot
''' for each crew member. EntityManager.AddVehicle reads the slots in a fixed order, and each
''' non-Nothing slot becomes a crew entity seated under the slot's name. The copy constructor clones
''' a template type for one placement by swapping in a new riferimenti string. The texture helpers
''' read the comma-separated texnumber list only when texfile is also set.
''' </summary>
Friend Class EntityType
    Public id As String
    Public category As Integer = -1
    Public type As String
    Public name As String
    Public nation As Integer
    ''' <summary>
    ''' Both dates default to DateTime.MinValue until they are assigned.
    ''' </summary>
    Public startdate As New DateTime
    Public enddate As New Date
    'People assigned to this Entity. May all be blank
    Public gunner As String
    Public driver As String
    Public charger As String
    Public commander As String
    Public sk_commander As String
    Public gunner1 As String
    Public gunner2 As String
    Public gunner3 As String
    Public passenger As String
    Public seat1 As String
    Public seat2 As String
    Public seat3 As String
    Public seat4 As String
    Public seat5 As String
    Public seat6 As String
    Public seat7 As String
    Public seat8 As String
    Public seat9 As String
    Public seat10 As String
    Public passenger1 As String
    Public passenger2 As String
    Public passenger3 As String
    Public passenger4 As String
    Public passenger5 As String
    Public passenger6 As String
    Public passenger7 As String
    Public passenger8 As String
    Public passenger9 As String
    Public passenger10 As String
    Public radio As String
    Public truck As String
    Public members As New ArrayList
    Public sk_members As New ArrayList
    Public texfile As String 'The Texture file
    Public texnumber As String 'The possible livery. It is a string of numbers separated by , (Ex. 121,78,112,89)
    Public parent As Entity
    Public riferimenti As String
    Public totmen As Integer

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Copies every field except totmen, which stays 0, and riferimenti, which is replaced. members
    ''' and sk_members are reference assignments, so the copy shares the same two lists with et.
    ''' </summary>
    Public Sub New(ByVal et As EntityType, ByVal riferimento As String)
        id = et.id
        category = et.category
        type = et.type
        name = et.name
        nation = et.nation
        startdate = et.startdate
        enddate = et.enddate
        gunner = et.gunner
        driver = et.driver
        charger = et.charger
        commander = et.commander
        sk_commander = et.sk_commander
        gunner1 = et.gunner1
        gunner2 = et.gunner2
        gunner3 = et.gunner3
        passenger = et.passenger
        seat1 = et.seat1
        seat2 = et.seat2
        seat3 = et.seat3
        seat4 = et.seat4
        seat5 = et.seat5
        seat6 = et.seat6
        seat7 = et.seat7
        seat8 = et.seat8
        seat9 = et.seat9
        seat10 = et.seat10
        passenger1 = et.passenger1
        passenger2 = et.passenger2
        passenger3 = et.passenger3
        passenger4 = et.passenger4
        passenger5 = et.passenger5
        passenger6 = et.passenger6
        passenger7 = et.passenger7
        passenger8 = et.passenger8
        passenger9 = et.passenger9
        passenger10 = et.passenger10
        radio = et.radio
        truck = et.truck
        members = et.members
        sk_members = et.sk_members
        texfile = et.texfile
        texnumber = et.texnumber
        parent = et.parent
        riferimenti = riferimento
    End Sub

    ''' <summary>
    ''' Tokens are matched exactly, with no trimming, so in "121, 78" the token " 78" does not match
    ''' "78". The result is False whenever texfile or texnumber is Nothing.
    ''' </summary>
    Public Function hasTexNumber(ByVal TextureNumber As String) As Boolean
        If texfile Is Nothing = False AndAlso texnumber Is Nothing = False Then
            Dim numbers() As String = texnumber.Split(","c)
            For Each number As String In numbers
                If number.Equals(TextureNumber) Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function


    Public Function getTexNumber(ByVal rand As Random) As String
        If texfile Is Nothing = False AndAlso texnumber Is Nothing = False Then
            Dim numbers() As String = texnumber.Split(","c)
            ' Next(Length + 1) can return Length itself, which yields Nothing. With
            ' "121,78,112,89", each of the four numbers and Nothing has a 1 in 5 chance.
            Dim choice As Integer = rand.Next(numbers.Length + 1)
            If choice < numbers.Length Then
                Return numbers(choice)
            End If
        End If
        Return Nothing
    End Function

End Class
