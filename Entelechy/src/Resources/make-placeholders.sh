#!/bin/bash
# Makes the blank placeholder icon resources that modIconHandler reads through My.Resources:
#   DRTL DSHR STAR D2DV D2XP W2BN .pcx  - 8-bit PCX sheets of 28x14 icons (PcxFileParser)
#   L_DRTL L_D2DV L_D2XP .pcx          - 8-bit PCX sheets of 64x38 icons (LargePcxFileParser)
#   L_DSHR L_STAR L_JSTR L_W2BN .png   - PNG sheets of 64x38 icons (LargePngFileParser)
#   WAR3.mpq                           - MPQ archive of blank 64x64 BLP1 icons, their index files
#                                        and iconnames.txt (modIconHandler.SaveBLP)
# Every sheet is a grid of columns x rows cells, read left to right, top to bottom; the cell count
# is the icon count modIconHandler.CheckDir expects. All pixels are blank (PCX: palette entry 0,
# black; PNG and BLP: transparent).
# Needs python3, ImageMagick (convert) and smpq. Run it from any folder; it writes beside itself.
set -euo pipefail
cd "$(dirname "$0")"

python3 - <<'PY'
import struct

def pcx(name, cell_w, cell_h, cols, rows):
    w, h = cell_w * cols, cell_h * rows
    bpl = w + (w & 1)                                   # bytes per line must be even
    header = struct.pack('<BBBBHHHHHH48sBBHHHH54s', 10, 5, 1, 8, 0, 0, w - 1, h - 1, 72, 72,
                         b'', 0, 1, bpl, 1, 0, 0, b'')
    line = bytearray()
    left = bpl
    while left:                                         # RLE runs of index 0, at most 63 each
        n = min(63, left)
        line += bytes((0xC0 | n, 0))
        left -= n
    with open(name + '.pcx', 'wb') as f:
        f.write(header + bytes(line) * h + b'\x0c' + bytes(768))

for name, cols, rows in [('DRTL', 4, 3), ('DSHR', 1, 1), ('STAR', 8, 9), ('D2DV', 20, 21),
                         ('D2XP', 21, 34), ('W2BN', 2, 17)]:
    pcx(name, 28, 14, cols, rows)
for name, cols, rows in [('L_DRTL', 4, 3), ('L_D2DV', 20, 21), ('L_D2XP', 21, 34)]:
    pcx(name, 64, 38, cols, rows)
PY

for sheet in L_DSHR:2x1 L_STAR:4x4 L_JSTR:2x1 L_W2BN:6x4; do
    name=${sheet%%:*}; cols=${sheet#*:}; cols=${cols%x*}; rows=${sheet#*x}
    convert -size $((64 * cols))x$((38 * rows)) xc:none -define png:exclude-chunks=date,time PNG32:"$name.png"
done

# WAR3.mpq: WAR3_<code>.blp and W3XP_<code>.blp at the archive root (SaveBLP writes
# <name>.blp.png), iconindex_def.txt / iconindex_def2.txt listing those names (CRLF, as
# ParseWAR3Icons splits them), iconnames.txt with "<WAR3|W3XP>_<code>=<display name>" lines
# (read by GetW3IcoName).
work=$(mktemp -d)
trap 'rm -rf "$work"' EXIT
python3 - "$work" <<'PY'
import struct, sys, os
out = sys.argv[1]
icons = [('W3H1', 'Human 1'), ('W3O1', 'Orc 1'), ('W3N1', 'Night Elf 1'), ('W3U1', 'Undead 1'),
         ('W3R1', 'Random 1')]
# BLP1 as modIconHandler.ParseBLP reads it: storage 1 (palette), 8 alpha bits, 64x64, picture
# type 4 (palette + alpha map), no mipmaps; 16 offsets, 16 sizes, 256-entry palette, then
# 4096 colour indexes and 4096 alpha values, all 0.
offset = 4 + 6 * 4 + 16 * 4 * 2 + 256 * 4
blp = (b'BLP1' + struct.pack('<6I', 1, 8, 64, 64, 4, 0)
       + struct.pack('<16I', offset, *[0] * 15) + struct.pack('<16I', 64 * 64 * 2, *[0] * 15)
       + bytes(256 * 4) + bytes(64 * 64 * 2))
assert len(blp) == offset + 8192
names = []
for product, index in (('WAR3', 'iconindex_def.txt'), ('W3XP', 'iconindex_def2.txt')):
    lines = []
    for code, title in icons:
        with open(os.path.join(out, f'{product}_{code}.blp'), 'wb') as f:
            f.write(blp)
        lines.append(f'{product}_{code}.blp')
        names.append(f'{product}_{code}={title}')
    with open(os.path.join(out, index), 'wb') as f:
        f.write('\r\n'.join(lines).encode() + b'\r\n')
with open(os.path.join(out, 'iconnames.txt'), 'wb') as f:
    f.write('\r\n'.join(names).encode() + b'\r\n')
PY
rm -f WAR3.mpq
(cd "$work" && smpq -c -q -M 1 -A "$OLDPWD/WAR3.mpq" *.blp *.txt)
ls -l DRTL.pcx DSHR.pcx STAR.pcx D2DV.pcx D2XP.pcx W2BN.pcx L_DRTL.pcx L_D2DV.pcx L_D2XP.pcx \
    L_DSHR.png L_STAR.png L_JSTR.png L_W2BN.png WAR3.mpq
