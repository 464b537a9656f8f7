#!/usr/bin/env python3
"""Stand-in for Virtual Radar Server's Compressed VRS receiver.

Listens on a port of this machine, as Virtual Radar Server does for a source that connects to it,
checks each message's length and CRC-16/ARC checksum, and prints one line a message with its
decoded fields. Ending the script is Virtual Radar Server going away.

Usage: python3 stubs/vrs_server.py [PORT]   (default 20000, on 127.0.0.1)
"""
import socket
import struct
import sys


def crc_arc(data):
    crc = 0
    for byte in data:
        crc ^= byte
        for _ in range(8):
            crc = (crc >> 1) ^ 0xA001 if crc & 1 else crc >> 1
    return crc


def decode(message):
    """Returns the message's fields as text, or raises ValueError where it is malformed."""
    if len(message) < 9 or message[0] != len(message):
        raise ValueError("bad length")
    if struct.unpack_from("<H", message, 1)[0] != crc_arc(message[3:]):
        raise ValueError("bad checksum")
    icao = int.from_bytes(message[4:7], "big")
    flags = struct.unpack_from("<H", message, 7)[0]
    at, fields = 9, [f"type={message[3]}", f"icao={icao:06X}"]

    def take(fmt):
        nonlocal at
        value = struct.unpack_from(fmt, message, at)[0]
        at += struct.calcsize(fmt)
        return value

    if flags & 0x0001:
        length = message[at]
        fields.append("callsign=" + message[at + 1:at + 1 + length].decode("ascii"))
        at += 1 + length
    if flags & 0x0002:
        raw = int.from_bytes(message[at:at + 3], "big")
        at += 3
        fields.append(f"altitude={-(raw & 0x7FFFFF) if raw & 0x800000 else raw}ft")
    if flags & 0x0004:
        fields.append(f"speed={take('<h')}kt")
    if flags & 0x0008:
        fields.append(f"track={take('<h') / 10}")
    if flags & 0x0010:
        fields.append(f"lat={take('<f'):.5f}")
    if flags & 0x0020:
        fields.append(f"lon={take('<f'):.5f}")
    if flags & 0x0040:
        fields.append(f"vrate={take('<h')}ft/min")
    if flags & 0x0080:
        fields.append(f"squawk={take('<h'):04d}")
    if flags & 0x0F00:
        fields.append(f"bits={take('<B'):#x}")
    if at != len(message):
        raise ValueError("fields do not fill the message")
    return " ".join(fields)


def serve(connection):
    buffered = b""
    while True:
        data = connection.recv(4096)
        if not data:
            return
        buffered += data
        while buffered and len(buffered) >= buffered[0] > 0:
            message, buffered = buffered[:buffered[0]], buffered[buffered[0]:]
            try:
                print(decode(message), flush=True)
            except (ValueError, UnicodeDecodeError, struct.error) as error:
                print(f"rejected ({error}): {message.hex()}", flush=True)


if __name__ == "__main__":
    port = int(sys.argv[1]) if len(sys.argv) > 1 else 20000
    with socket.create_server(("127.0.0.1", port)) as server:
        print(f"Virtual Radar Server stand-in on 127.0.0.1:{port}", flush=True)
        while True:
            connection, peer = server.accept()
            print(f"source connected from {peer[0]}:{peer[1]}", flush=True)
            with connection:
                serve(connection)
            print("source disconnected", flush=True)
