' Stand-in for the game's script host (ScriptHookVDotNet): the enums the mod and the menu stand-in name.
Namespace GTA
    Public Enum Control
        ScriptPadRight
        ScriptRUp
        VehicleExit
        FrontendUp
        FrontendDown
        FrontendAccept
        FrontendCancel
    End Enum

    Public Enum VehicleClass
        Compacts
        Coupes
        Muscle
        OffRoad
        Sedans
        Sports
        SportsClassics
        Super
        SUVs
        Vans
        Commercial
        Cycles
        Emergency
        Helicopters
        Industrial
        Military
        Motorcycles
        Service
        Utility
        Planes
    End Enum

    Public Enum VehicleDoor
        FrontLeftDoor
        FrontRightDoor
        BackLeftDoor
        Hood
    End Enum

    ''' <summary>Seats in the order a shuffle moves through them.</summary>
    Public Enum VehicleSeat
        ''' <summary>
        ''' Driver is 0 and Passenger is 1 here, whereas the script host numbers them -1 and 0, so
        ''' seat numbers passed to natives disagree.
        ''' </summary>
        Driver
        Passenger
    End Enum

    Public Enum VehicleLockStatus
        Unlocked
        CannotBeTriedToEnter
    End Enum

    Public Enum VehicleMod
        Aerials
        AirFilter
        ArchCover
        Armor
        BackWheels
        Brakes
        ColumnShifterLevers
        Dashboard
        DialDesign
        DoorSpeakers
        Engine
        EngineBlock
        Exhaust
        Fender
        Frame
        FrontBumper
        FrontWheels
        Grille
        Hood
        Horns
        Hydraulics
        Livery
        Ornaments
        Plaques
        PlateHolder
        RearBumper
        RightFender
        Roof
        Seats
        SideSkirt
        Speakers
        Spoilers
        SteeringWheels
        Struts
        Suspension
        Tank
        Transmission
        Trim
        TrimDesign
        Trunk
        VanityPlates
        Windows
    End Enum

    Public Enum VehicleToggleMod
        TireSmoke
        Turbo
        XenonHeadlights
    End Enum

    Public Enum VehicleNeonLight
        Back
        Front
        Left
        Right
    End Enum
End Namespace
