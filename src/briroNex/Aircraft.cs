/*
 * Holds one aircraft's state as decoded from a report, with a valid flag for each group of fields:
 * position, altitude, heading, velocity and callsign. updateAircraft merges a newer report with
 * the same ICAO into a stored instance. It copies only the groups the report marks valid, so
 * values from earlier reports survive reports that lack them. A new instance starts with every
 * valid flag false and a squawk of 0xFFFF, meaning no squawk known.
 */
using System;

namespace briroNex;

internal class Aircraft : IDisposable
{
    public enum AltitudeType : byte
    {
        PRESSURE_ALTITUDE,
        GEOMETRIC
    }

    public enum EmitterType : byte
    {
        NO_INFO,
        LIGHT_TYPE,
        SMALL_TYPE,
        LARGE_TYPE,
        HIGH_VORTEX_TYPE,
        HEAVY_TYPE,
        HIGHLY_MANUV_TYPE,
        ROTOCRAFT_TYPE,
        UNASSIGNED_TYPE,
        GLIDER_TYPE,
        LIGHTER_AIR_TYPE,
        PARACHUTE_TYPE,
        ULTRA_LIGHT_TYPE,
        UNASSIGNED2_TYPE,
        UAV_TYPE,
        SPACE_TYPE,
        UNASSIGNED3_TYPE,
        EMERGENCY_SURFACE_TYPE,
        SERVICE_SURFACE_TYPE,
        POINT_OBSTACLE_TYPE
    }

    /// <summary>
    /// Identity of the aircraft: updateAircraft merges only reports with an equal ICAO, and
    /// AircraftComparator orders by it.
    /// </summary>
    public uint ICAO;

    public int latitude;
    public int longitude;
    public bool validLatLog;
    /// <summary>
    /// Set by updateAircraft when a report has no valid position, so the stored position is kept
    /// but marked as not refreshed.
    /// </summary>
    public bool oldLatLog;

    public int altitude;
    public AltitudeType altitudeType;
    public bool validAltitude;

    public ushort heading;
    public bool validHeading;

    public ushort horVelocity;
    public short verVelocity;
    public bool validVelocity;

    /// <summary>
    /// 0xFFFF stands for "no squawk"; updateAircraft ignores reports that carry it.
    /// </summary>
    public ushort squack;

    public string callSign;
    public EmitterType emitterType;
    public bool validCallsign;

    /// <summary>
    /// Copied from the last payload byte and overwritten on every update.
    /// </summary>
    public byte tslc;

    public Aircraft()
    {
        ICAO = 0;
        latitude = 0;
        longitude = 0;

        altitude = 0;
        altitudeType = AltitudeType.PRESSURE_ALTITUDE;

        heading = 0;
        horVelocity = 0;
        verVelocity = 0;

        squack = 0xFFFF;
        callSign = "";
        emitterType = EmitterType.NO_INFO;

        tslc = 0;

        validLatLog = false;
        oldLatLog = false;
        validAltitude = false;
        validHeading = false;
        validVelocity = false;
        validCallsign = false;
    }

    /// <summary>
    /// Returns true only when the report has this aircraft's ICAO; on null or another ICAO nothing
    /// changes and it returns false.
    /// </summary>
    public bool updateAircraft(Aircraft? aAircraft)
    {
        if (aAircraft == null)
        {
            return false;
        }

        if (aAircraft.ICAO == this.ICAO)
        {
            if (aAircraft.validLatLog)
            {
                this.validLatLog = true;
                // The report's own oldLatLog is taken, so a fresh position clears the old mark
                // when the report's flag is false.
                this.oldLatLog = aAircraft.oldLatLog;
                this.latitude = aAircraft.latitude;
                this.longitude = aAircraft.longitude;
            }
            else
            {
                this.oldLatLog = true;
            }

            // Valid flags are only ever set here, never cleared, so once a group has been seen it
            // stays valid with its last value.
            if (aAircraft.validAltitude)
            {
                this.validAltitude = true;
                this.altitude = aAircraft.altitude;
                this.altitudeType = aAircraft.altitudeType;
            }

            if (aAircraft.validHeading)
            {
                this.validHeading = true;
                this.heading = aAircraft.heading;
            }

            if (aAircraft.validVelocity)
            {
                this.validVelocity = true;
                this.horVelocity = aAircraft.horVelocity;
                this.verVelocity = aAircraft.verVelocity;
            }

            if (aAircraft.validCallsign)
            {
                this.validCallsign = true;
                this.callSign = aAircraft.callSign;
                this.emitterType = aAircraft.emitterType;
            }

            // Squawk has no valid flag: 0xFFFF marks a report without one, which keeps the stored
            // squawk. tslc is always overwritten.
            if (aAircraft.squack != 0xFFFF)
            {
                this.squack = aAircraft.squack;
            }
            this.tslc = aAircraft.tslc;

            return true;
        }

        return false;
    }

    /// <summary>
    /// Aircraft holds nothing to release.
    /// </summary>
    protected virtual void Dispose(bool disposing)
    {
    }

    public void Dispose()
    {
        Dispose(true);
        GC.SuppressFinalize(this);
    }
}
