''' <summary>
''' Wraps player, event, board result, hand record, ranking and movement data in classes that COM
''' clients can create and read through the interfaces the ComClass attribute generates. Each class
''' exposes only public properties and a public parameterless constructor. ComPlayer, ComEvent and
''' ComBoardResult also have a constructor that copies a CommunicatorTypes object field by field.
''' The other three classes are filled by setting their properties one at a time.
''' </summary>
<ComClass(ComPlayer.ClassId, ComPlayer.InterfaceId, ComPlayer.EventsId)>
Public Class ComPlayer

    ''' <summary>
    ''' ComClass uses these three GUIDs as the class, interface and events identifiers in the
    ''' registry. Registered COM clients look the class up by them, so changing one stops existing
    ''' clients from finding it.
    ''' </summary>
    Public Const ClassId As String = "90dc6e69-e43b-4d9f-89bf-f67286ed1531"
    Public Const InterfaceId As String = "a3facc27-1cb5-44de-a1e4-8b041ab91bbd"
    Public Const EventsId As String = "0e04b8ef-41bc-4748-b5f6-0e3ce624f7bd"

    ''' <summary>
    ''' COM can only create a class through a public constructor that takes no arguments, so this
    ''' stays even though it does nothing.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' COM cannot call a constructor that takes arguments, so only .NET code uses this one to build
    ''' the wrapper. A Nothing player throws NullReferenceException on the first field read.
    ''' </summary>
    Public Sub New(player As CommunicatorTypes.OnlinePlayer)
        Me.sectionNumber = player.sectionNumber
        Me.pairNumber = player.pairNumber
        Me.playerNumber = player.playerNumber
        Me.direction = player.direction
        Me.memberNumber = player.memberNumber
        Me.playerName = player.playerName
        Me.firstName = player.firstName
        Me.lastName = player.lastName
    End Sub

    Public Property sectionNumber As String
    Public Property pairNumber As String
    Public Property playerNumber As String
    Public Property direction As String
    Public Property memberNumber As String
    Public Property playerName As String
    ''' <summary>
    ''' The copying constructor does not fill sessionGUID, so it stays Nothing until someone sets
    ''' it.
    ''' </summary>
    Public Property sessionGUID As String
    Public Property firstName As String
    Public Property lastName As String
End Class

<ComClass(ComEvent.ClassId, ComEvent.InterfaceId, ComEvent.EventsId)>
Public Class ComEvent

    Public Const ClassId As String = "59e8a584-be7d-41d9-a28a-e625a1026974"
    Public Const InterfaceId As String = "d15a236b-5ad2-4d15-a672-a10826743948"
    Public Const EventsId As String = "1e388645-9899-4514-a202-4ea9ae0b641e"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies seven members, one per property; passing Nothing for ev throws on the first read.
    ''' </summary>
    Public Sub New(ev As CommunicatorTypes.Event)
        Me.Guid = ev.Guid
        Me.Name = ev.Name
        Me.StartTime = ev.StartTime
        Me.EventType = ev.EventType
        Me.Status = ev.Status
        Me.SessionInternalId = ev.SessionInternalId
        Me.ProcessingFee = ev.ProcessingFee
    End Sub

    Public Property Guid As String
    Public Property Name As String
    Public Property StartTime As String
    ''' <summary>
    ''' EventType, Status and ProcessingFee are Integer, while every other property in these classes
    ''' is a String.
    ''' </summary>
    Public Property EventType As Integer
    Public Property Status As Integer
    Public Property SessionInternalId As String
    Public Property ProcessingFee As Integer
End Class

<ComClass(ComHandRecord.ClassId, ComHandRecord.InterfaceId, ComHandRecord.EventsId)>
Public Class ComHandRecord

    Public Const ClassId As String = "acb8fbe0-98e4-4c84-b18c-2a336071886c"
    Public Const InterfaceId As String = "1f147878-9bb0-44f2-a6aa-bab9dd7f028e"
    Public Const EventsId As String = "5bafde8c-b89b-4c7c-bf89-10bf566e82dc"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Four hands times four suits gives sixteen properties, one per hand and suit, plus section
    ''' and board. There is no copying constructor, so each property is set directly.
    ''' </summary>
    Public Property sectionNumber As String
    Public Property board As String
    Public Property northSpades As String
    Public Property northHearts As String
    Public Property northDiamonds As String
    Public Property northClubs As String
    Public Property southSpades As String
    Public Property southHearts As String
    Public Property southDiamonds As String
    Public Property southClubs As String
    Public Property eastSpades As String
    Public Property eastHearts As String
    Public Property eastDiamonds As String
    Public Property eastClubs As String
    Public Property westSpades As String
    Public Property westHearts As String
    Public Property westDiamonds As String
    Public Property westClubs As String
End Class

<ComClass(ComBoardResult.ClassId, ComBoardResult.InterfaceId, ComBoardResult.EventsId)>
Public Class ComBoardResult

    Public Const ClassId As String = "0dd4f23a-5724-4b54-960f-f4209eba07d4"
    Public Const InterfaceId As String = "f9baba32-5898-4b57-9923-5c0a75513611"
    Public Const EventsId As String = "5ffb9529-ab33-48ca-a648-d4b75f7fddba"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies all sixteen properties; the declaration order below differs from the order of these
    ''' assignments.
    ''' </summary>
    Public Sub New(result As CommunicatorTypes.boardresult)
        Me.scoreId = result.scoreId
        Me.board = result.board
        Me.contractDoubleRedouble = result.contractDoubleRedouble
        Me.contractLevel = result.contractLevel
        Me.contractTrump = result.contractTrump
        Me.declarer = result.declarer
        Me.direction = result.direction
        Me.directionPlayed = result.directionPlayed
        Me.leadcard = result.leadcard
        Me.pairNumber = result.pairNumber
        ' Inside this constructor, the bare name result refers to the parameter. Me is what sends
        ' the value to the property of the same name.
        Me.result = result.result
        Me.round = result.round
        Me.score = result.score
        Me.sectionNumber = result.sectionNumber
        Me.tricks = result.tricks
        Me.unusualScore = result.unusualScore
    End Sub

    Public Property scoreId As String
    Public Property sectionNumber As String
    Public Property pairNumber As String
    Public Property direction As String
    Public Property board As String
    Public Property round As String
    Public Property contractLevel As String
    Public Property contractTrump As String
    Public Property contractDoubleRedouble As String
    Public Property tricks As String
    Public Property declarer As String
    Public Property leadcard As String
    Public Property score As String
    Public Property directionPlayed As String
    Public Property result As String
    Public Property unusualScore As String
End Class

<ComClass(ComRanking.ClassId, ComRanking.InterfaceId, ComRanking.EventsId)>
Public Class ComRanking

    Public Const ClassId As String = "e02af355-ed39-42aa-8a57-b6b71fb2346b"
    Public Const InterfaceId As String = "c6193db4-c992-43fa-83d2-c6083b86fb5b"
    Public Const EventsId As String = "c42fede1-a297-400c-85a7-f3f69d0d4189"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' One pair's rank and result within a section, filled only through property setters.
    ''' </summary>
    Public Property sectionNumber As String
    Public Property pairNumber As String
    Public Property direction As String
    Public Property rankNumber As String
    Public Property result As String
End Class

<ComClass(ComMovement.ClassId, ComMovement.InterfaceId, ComMovement.EventsId)>
Public Class ComMovement

    Public Const ClassId As String = "ddc518b5-082f-4b70-8bb9-6fc70f0d2f34"
    Public Const InterfaceId As String = "634397b9-f72b-4803-a3a6-68440c204290"
    Public Const EventsId As String = "9877f553-a32f-4306-8a71-7b07c31b8575"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Each instance gives, for one pair in one round, the table, the opponent pair and its
    ''' direction, and the boards played.
    ''' </summary>
    Public Property sectionNumber As String
    Public Property pairNumber As String
    Public Property pairDirection As String
    Public Property round As String
    Public Property opponentPairNumber As String
    Public Property opponentPairDirection As String
    Public Property table As String
    Public Property direction As String
    Public Property boards As String
End Class
