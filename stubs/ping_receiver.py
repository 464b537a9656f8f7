#!/usr/bin/env python3
"""Stand-in for the Ping ADS-B receiver on a serial port.

Opens a pseudo-terminal, links its device at the path given, and writes to it the MAVLink 1
ADSB_VEHICLE frames built from the reports in a CSV file, one report a line, in a loop, with a
HEARTBEAT frame after each pass. Ending the script is the receiver going away.

CSV columns (a header line first): icao (hex), lat, lon (degrees), altitude (m), heading
(degrees), hor_velocity, ver_velocity (m/s, up positive), callsign, squawk. An empty field
leaves its valid flag clear (lat and lon go together, and so do the two velocities).

Usage: python3 stubs/ping_receiver.py LINK [CSV] [--interval SECONDS]
"""
import argparse
import csv
import os
import signal
import struct
import sys
import time
import tty

ADSB_VEHICLE, ADSB_CRC_EXTRA = 246, 184
HEARTBEAT, HEARTBEAT_CRC_EXTRA = 0, 50


def crc_x25(data):
    """CRC-16/MCRF4XX, as MAVLink computes its checksum."""
    crc = 0xFFFF
    for byte in data:
        crc ^= byte
        for _ in range(8):
            crc = (crc >> 1) ^ 0x8408 if crc & 1 else crc >> 1
    return crc


def frame(sequence, message_id, payload, crc_extra):
    header = bytes([len(payload), sequence & 0xFF, 1, 1, message_id])
    return b"\xfe" + header + payload + struct.pack("<H", crc_x25(header + payload + bytes([crc_extra])))


def adsb_payload(row):
    """Packs one CSV report as an ADSB_VEHICLE payload, setting the flags of the fields given."""
    def field(name, scale, flag):
        nonlocal flags
        if row.get(name, "").strip() == "":
            return 0
        flags |= flag
        return round(float(row[name]) * scale)

    flags = 0
    lat, lon = field("lat", 1e7, 0x01), field("lon", 1e7, 0x01)
    altitude = field("altitude", 1000, 0x02)
    heading = field("heading", 100, 0x04)
    hor, ver = field("hor_velocity", 100, 0x08), field("ver_velocity", 100, 0x08)
    squawk = field("squawk", 1, 0x20)
    callsign = row.get("callsign", "").strip()
    if callsign:
        flags |= 0x10
    return struct.pack("<IiiiHHhHHB9sBB", int(row["icao"], 16), lat, lon, altitude, heading, hor, ver,
                       flags, squawk, 0, callsign.encode("ascii"), 1, 0)


def main():
    parser = argparse.ArgumentParser(description=__doc__.splitlines()[0])
    parser.add_argument("link", help="path at which to link the pseudo-terminal, such as /tmp/ttyPING")
    parser.add_argument("csv", nargs="?", default=os.path.join(os.path.dirname(__file__), "aircraft.csv"))
    parser.add_argument("--interval", type=float, default=0.5, help="seconds between frames")
    args = parser.parse_args()
    with open(args.csv, newline="") as f:
        reports = list(csv.DictReader(f))

    master, slave = os.openpty()
    tty.setraw(slave)
    if os.path.islink(args.link):
        os.unlink(args.link)
    os.symlink(os.ttyname(slave), args.link)
    signal.signal(signal.SIGTERM, lambda *_: sys.exit(0))
    print(f"Ping receiver stand-in on {args.link} -> {os.ttyname(slave)}", flush=True)
    sequence = 0
    try:
        while True:
            for row in reports:
                os.write(master, frame(sequence, ADSB_VEHICLE, adsb_payload(row), ADSB_CRC_EXTRA))
                sequence += 1
                print(f"ADSB_VEHICLE {row['icao']} {row.get('callsign', '')}", flush=True)
                time.sleep(args.interval)
            os.write(master, frame(sequence, HEARTBEAT, bytes(4) + bytes([27, 8, 0, 4, 3]), HEARTBEAT_CRC_EXTRA))
            sequence += 1
    except KeyboardInterrupt:
        pass
    finally:
        os.unlink(args.link)


if __name__ == "__main__":
    main()
