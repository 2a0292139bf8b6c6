#!/usr/bin/env python3
# Stand-in for the web sites the program reaches (Aozora Bunko catalogue pages, cards and files, syosetu
# novels, RSS feeds, Yahoo's MA and Furigana services, Amazon's cover search), as a local HTTP proxy on
# 127.0.0.1: set the program's proxy to 127.0.0.1:PORT. Nothing leaves this machine.
#   http://HOST/PATH   -> ROOT/HOST/PATH (a folder gives its index.html); else 404
#   POST .../Furigana* -> Yahoo Furigana V1 XML; other POSTs with sentence= -> Yahoo MA V1 XML (readings by MeCab)
#   GET ...?field-keywords=... -> Amazon-like result page (Shift_JIS) listing ROOT/amazon/*.jpg (served as http://amazon/NAME.jpg)
# Usage: python3 webproxy.py [PORT] --root DIR      (needs the mecab command with mecab-ipadic-utf8)
import mimetypes, os, posixpath, subprocess, sys
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import parse_qs, quote, unquote, urlsplit
from xml.sax.saxutils import escape

ROOT = "."

ROMA = dict(zip("あいうえおかきくけこさしすせそたちつてとなにぬねのはひふへほまみむめもやゆよらりるれろわをん"
                "がぎぐげござじずぜぞだぢづでどばびぶべぼぱぴぷぺぽぁぃぅぇぉゎゔ",
                ("a i u e o ka ki ku ke ko sa shi su se so ta chi tsu te to na ni nu ne no ha hi fu he ho "
                 "ma mi mu me mo ya yu yo ra ri ru re ro wa wo n ga gi gu ge go za ji zu ze zo da ji zu de do "
                 "ba bi bu be bo pa pi pu pe po a i u e o wa vu").split()))


def mecab(text):
    """[(surface, hiragana reading)] from the mecab command (IPADIC: reading is feature 8, else the surface)."""
    out = subprocess.run(["mecab"], input=text, capture_output=True, encoding="utf-8").stdout
    words = []
    for line in out.splitlines():
        if "\t" not in line:
            continue
        surface, feat = line.split("\t", 1)
        f = feat.split(",")
        yomi = f[7] if len(f) > 7 and f[7] != "*" else surface
        words.append((surface, "".join(chr(ord(c) - 0x60) if "ァ" <= c <= "ヶ" else c for c in yomi)))
    return words


def roman(kana):
    s, i = "", 0
    while i < len(kana):
        c, nx = kana[i], kana[i + 1:i + 2]
        if nx and nx in "ゃゅょ" and c in ROMA and c not in "あいうえおん":
            r = ROMA[c]
            r = (r[:-1] if r[-2:] in ("hi", "ji") else r[:-1] + "y") + {"ゃ": "a", "ゅ": "u", "ょ": "o"}[nx]
            i += 1
        elif c == "っ" and nx in ROMA:
            r = ROMA[nx][0]
        elif c == "ー":
            r = s[-1:] if s[-1:] in "aiueo" else "-"
        else:
            r = ROMA.get(c, c)
        s += r
        i += 1
    return s


class Handler(BaseHTTPRequestHandler):
    protocol_version = "HTTP/1.1"

    def reply(self, code, body, ctype="text/html"):
        self.send_response(code)
        self.send_header("Content-Type", ctype)
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        self.wfile.write(body)

    def target(self):
        u = urlsplit(self.path)
        return (u.hostname or self.headers.get("Host", "").split(":")[0]), u.path or "/", u.query

    def do_GET(self):
        host, path, query = self.target()
        q = parse_qs(query)
        if "field-keywords" in q:
            return self.amazon(q["field-keywords"][0])
        rel = posixpath.normpath("/" + unquote(path)).lstrip("/")
        f = os.path.join(ROOT, host, rel)
        if os.path.isdir(f):
            f = os.path.join(f, "index.html")
        if not host or host.startswith(".") or not os.path.isfile(f):
            return self.reply(404, b"<html><body>404 Not Found</body></html>")
        with open(f, "rb") as fh:
            self.reply(200, fh.read(), mimetypes.guess_type(f)[0] or "application/octet-stream")

    def do_POST(self):
        host, path, _ = self.target()
        n = int(self.headers.get("Content-Length", 0))
        form = parse_qs(self.rfile.read(n).decode("utf-8"))
        if "sentence" not in form:
            return self.reply(404, b"<html><body>404 Not Found</body></html>")
        words = mecab(form["sentence"][0])
        if "furigana" in path.lower():
            items = "".join("<Word><Surface>%s</Surface><Furigana>%s</Furigana><Roman>%s</Roman></Word>"
                            % (escape(s), escape(y), escape(roman(y))) for s, y in words)
            xml = ('<ResultSet xmlns="urn:yahoo:jp:jlp:FuriganaService"><Result><WordList>%s</WordList></Result>'
                   '</ResultSet>' % items)
        else:
            items = "".join("<word><surface>%s</surface><reading>%s</reading></word>" % (escape(s), escape(y))
                            for s, y in words)
            xml = ('<ResultSet xmlns="urn:yahoo:jp:jlp"><ma_result><total_count>%d</total_count>'
                   '<filtered_count>%d</filtered_count><word_list>%s</word_list></ma_result></ResultSet>'
                   % (len(words), len(words), items))
        self.reply(200, ('<?xml version="1.0" encoding="UTF-8"?>\n' + xml).encode("utf-8"), "text/xml; charset=UTF-8")

    def amazon(self, keywords):
        """Covers in ROOT/amazon, those whose name holds a keyword first; title = file name."""
        d = os.path.join(ROOT, "amazon")
        names = sorted(n for n in (os.listdir(d) if os.path.isdir(d) else []) if n.lower().endswith(".jpg"))
        names.sort(key=lambda n: not any(k in n for k in keywords.split()))
        rows = []
        for n in names:
            with open(os.path.join(d, n), "rb") as fh:
                w, h = jpeg_size(fh.read())
            url = "http://amazon/" + quote(n)
            rows.append('<div><img src="%s" alt="%s" width=%d height=%d>\n<a href="%s">%s</a></div>\n'
                        % (url, escape(n[:-4], {'"': "&quot;"}), w, h, url, n[:-4]))
        html = ('<html><head><meta http-equiv="Content-Type" content="text/html; charset=Shift_JIS">'
                '<title>%s</title></head><body>\n%s</body></html>' % (escape(keywords), "".join(rows)))
        self.reply(200, html.encode("cp932", "replace"), "text/html; charset=Shift_JIS")


def jpeg_size(b):
    i = 2
    while i + 9 < len(b):
        marker, seglen = b[i + 1], int.from_bytes(b[i + 2:i + 4], "big")
        if 0xC0 <= marker <= 0xCF and marker not in (0xC4, 0xC8, 0xCC):
            return int.from_bytes(b[i + 7:i + 9], "big"), int.from_bytes(b[i + 5:i + 7], "big")
        i += 2 + seglen
    return 0, 0


if __name__ == "__main__":
    args = sys.argv[1:]
    if "--root" in args:
        k = args.index("--root")
        ROOT = args[k + 1]
        del args[k:k + 2]
    port = int(args[0]) if args else 8080
    print("webproxy on 127.0.0.1:%d, root %s" % (port, os.path.abspath(ROOT)), flush=True)
    ThreadingHTTPServer(("127.0.0.1", port), Handler).serve_forever()
