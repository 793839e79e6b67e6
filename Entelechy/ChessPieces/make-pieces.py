#!/usr/bin/env python3
"""Makes the blank placeholder piece icons ChessPieces.dll carries: I<size>_<W|B>_<Piece>.ico for the square
sizes the board offers, each a plain disc in the piece's colour with the piece's letter on it (4-bit ICO)."""
import struct

SIZES = (32, 48, 64, 96, 128)
GLYPHS = {  # 5 x 7 letters
    "Pawn": ["11110", "10001", "10001", "11110", "10000", "10000", "10000"],
    "Knight": ["10001", "11001", "10101", "10011", "10001", "10001", "10001"],
    "Bishop": ["11110", "10001", "10001", "11110", "10001", "10001", "11110"],
    "Rook": ["11110", "10001", "10001", "11110", "10100", "10010", "10001"],
    "Queen": ["01110", "10001", "10001", "10001", "10101", "10010", "01101"],
    "King": ["10001", "10010", "10100", "11000", "10100", "10010", "10001"],
}
PALETTE = [(0, 0, 0), (240, 240, 230), (20, 20, 20), (128, 128, 128)] + [(0, 0, 0)] * 12


def icon(size, white, glyph):
    face, mark = (1, 2) if white else (2, 1)
    px = [[0] * size for _ in range(size)]
    c, r = (size - 1) / 2, size * 0.42
    for y in range(size):
        for x in range(size):
            d = ((x - c) ** 2 + (y - c) ** 2) ** 0.5
            if d <= r:
                px[y][x] = 3 if d > r - max(1, size // 24) else face
    cell = max(1, size // 12)
    ox, oy = (size - 5 * cell) // 2, (size - 7 * cell) // 2
    for gy, row in enumerate(glyph):
        for gx, bit in enumerate(row):
            if bit == "1":
                for y in range(oy + gy * cell, oy + (gy + 1) * cell):
                    for x in range(ox + gx * cell, ox + (gx + 1) * cell):
                        px[y][x] = mark
    xor, andm = b"", b""
    for y in reversed(range(size)):  # bottom-up rows
        row = bytes((px[y][x] << 4) | px[y][x + 1] for x in range(0, size, 2))
        xor += row + b"\0" * (-len(row) % 4)
        bits = bytes(sum((px[y][x + i] == 0) << (7 - i) for i in range(8)) for x in range(0, size, 8))
        andm += bits + b"\0" * (-len(bits) % 4)
    pal = b"".join(struct.pack("<BBBB", b, g, r, 0) for r, g, b in PALETTE)
    dib = struct.pack("<IiiHHIIiiII", 40, size, size * 2, 1, 4, 0, len(xor) + len(andm), 0, 0, 16, 0) + pal + xor + andm
    head = struct.pack("<HHH", 0, 1, 1) + struct.pack("<BBBBHHII", size % 256, size % 256, 16, 0, 1, 4, len(dib), 22)
    return head + dib


for size in SIZES:
    for side in "WB":
        for name, glyph in GLYPHS.items():
            with open(f"I{size}_{side}_{name}.ico", "wb") as f:
                f.write(icon(size, side == "W", glyph))
