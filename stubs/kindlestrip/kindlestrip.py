#!/usr/bin/env python3
# Stand-in for kindlestrip.py: writes a copy of a MOBI file without its SRCS records (the sources that
# kindlegen embeds); a file without them is copied unchanged. Prints one line on success.
# Usage: kindlestrip.py IN.mobi OUT.mobi
import os, struct, sys

SKIP = 0xFFFFFFFF


def strip(data):
    """Returns (new data, number of SRCS records removed)."""
    n = struct.unpack_from(">H", data, 76)[0]
    offs = [struct.unpack_from(">L", data, 78 + 8 * i)[0] for i in range(n)] + [len(data)]
    recs = [data[offs[i]:offs[i + 1]] for i in range(n)]
    rec0 = bytearray(recs[0])
    if data[60:68] != b"BOOKMOBI" or len(rec0) < 232:
        return data, 0
    first, count = struct.unpack_from(">LL", rec0, 224)
    if first == SKIP or count == 0 or first + count > n or recs[first][:4] != b"SRCS":
        return data, 0
    # record indexes behind the removed ones move down: first non-book, first image, FCIS, FLIS, EXTH 121 (KF8 boundary)
    def fix(off):
        v = struct.unpack_from(">L", rec0, off)[0]
        if v != SKIP and v > first:
            struct.pack_into(">L", rec0, off, v - count)
    for off in (80, 108, 200, 208):
        fix(off)
    struct.pack_into(">LL", rec0, 224, SKIP, 0)
    hlen = struct.unpack_from(">L", rec0, 20)[0]
    if struct.unpack_from(">L", rec0, 128)[0] & 0x40 and rec0[16 + hlen:20 + hlen] == b"EXTH":
        pos, end = 16 + hlen + 12, 16 + hlen + struct.unpack_from(">L", rec0, 20 + hlen)[0]
        while pos < end:
            typ, size = struct.unpack_from(">LL", rec0, pos)
            if typ == 121:
                fix(pos + 8)
            pos += size
    recs = [bytes(rec0)] + recs[1:first] + recs[first + count:]
    head = bytearray(data[:78])
    struct.pack_into(">H", head, 76, len(recs))
    pos = 78 + 8 * len(recs) + 2
    for i, r in enumerate(recs):
        head += struct.pack(">LL", pos, 2 * i)
        pos += len(r)
    return bytes(head) + b"\0\0" + b"".join(recs), count


if __name__ == "__main__":
    src, dst = sys.argv[1:3]
    if os.sep == "/":
        dst = dst.replace("\\", "/")  # the caller joins the folder and "Strip_<name>" with a backslash
    with open(src, "rb") as f:
        out, removed = strip(f.read())
    with open(dst, "wb") as f:
        f.write(out)
    print("%s: %d SRCS record(s) removed -> %s" % (src, removed, dst) if removed else "%s: no SRCS record, copied -> %s" % (src, dst))
