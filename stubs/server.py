#!/usr/bin/env python3
# Stand-in for the three web hosts the program uses: www.shopfinder.example (search, result files,
# images), www.pricecheck.example (version file, download page), www.shop-tool.example (help).
# HTTPS on 127.0.0.1:443; answers are computed from catalogue.tsv beside this file.
# Env: JALNODOR_STUB_DIR (working folder: cert.pem, key.pem, navi/), JALNODOR_SERVER_VERSION,
# JALNODOR_NAVI_DELAY (seconds before a search's result files appear, default 3).
import hashlib, html, os, re, ssl, struct, subprocess, sys, threading, zlib
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import parse_qs, unquote, urlsplit

HERE = os.path.dirname(os.path.abspath(__file__))
HOSTS = ["www.shopfinder.example", "www.pricecheck.example", "www.shop-tool.example"]
PAGE_SIZE = 4
STUB_DIR = os.environ.get("JALNODOR_STUB_DIR") or sys.exit("server.py: set JALNODOR_STUB_DIR")
NAVI_DIR = os.path.join(STUB_DIR, "navi")


def load_catalogue():
    genres, items = {}, []  # genres: id -> (parent id, name); items: field tuples
    with open(os.path.join(HERE, "catalogue.tsv"), encoding="utf-8") as f:
        for line in f:
            fs = line.rstrip("\r\n").split("\t")
            if fs[0] == "G":
                genres[int(fs[1])] = (int(fs[2]), fs[3])
            elif fs[0] == "I":  # id, genre, name, price, shop, image
                items.append((fs[1], int(fs[2]), fs[3], fs[4], fs[5], fs[6]))
    return genres, items


GENRES, ITEMS = load_catalogue()
IMAGES = {it[5] for it in ITEMS if it[5].startswith("/img/")}  # the images this server has


def server_version():
    if os.environ.get("JALNODOR_SERVER_VERSION"):
        return os.environ["JALNODOR_SERVER_VERSION"]
    with open(os.path.join(HERE, "..", "src", "JalnoDor.vbproj"), encoding="utf-8-sig") as f:
        return re.search(r"<Version>\s*([^<\s]+)\s*</Version>", f.read()).group(1)


def under(genre, top):
    """True when genre is top or lies below it."""
    while genre:
        if genre == top:
            return True
        genre = GENRES.get(genre, (0,))[0]
    return False


def genre_rows(cat):
    chain, g = [], cat
    while g:
        chain.insert(0, g)
        g = GENRES[g][0]
    rows = ["CATE:%d\t%s\tpar" % (g, GENRES[g][1]) for g in chain[:-1]]
    if cat:
        rows.append("CATE:%d\t%s\tcur" % (cat, GENRES[cat][1]))
    return rows + ["CATE:%d\t%s\tchi" % (g, n) for g, (p, n) in GENRES.items() if p == cat]


def write_results(navi, cat, keyword):
    """Writes navi.tsv (page 1), navi_p.tsv (pages from 2 on), then navi.end, EUC-JP with LF."""
    words = keyword.split()
    found = [it for it in ITEMS if all(w in it[2] for w in words) and (cat == 0 or under(it[1], cat))]
    pages = [found[i:i + PAGE_SIZE] for i in range(0, len(found), PAGE_SIZE)] or [[]]
    head = (["PAGE:%d" % len(pages)] if len(pages) > 1 else []) + genre_rows(cat)
    for p, page in enumerate(pages, 1):
        items = ["\t".join((i, "/item/" + i, img, name, price, shop))
                 for i, _, name, price, shop, img in page]
        text = "\n".join(head + items + ["END"]) + "\n"
        name = navi + (".tsv" if p == 1 else "_%d.tsv" % p)
        with open(os.path.join(NAVI_DIR, name), "wb") as f:
            f.write(text.encode("euc-jp", "replace"))
    with open(os.path.join(NAVI_DIR, navi + ".end"), "wb") as f:
        f.write(b"END\n")


def png(path):
    """A 40x30 PNG of one colour taken from the path."""
    w, h, rgb = 40, 30, hashlib.md5(path.encode()).digest()[:3]

    def chunk(kind, data):
        return struct.pack(">I", len(data)) + kind + data + struct.pack(">I", zlib.crc32(kind + data))
    raw = (b"\0" + rgb * w) * h
    return (b"\x89PNG\r\n\x1a\n" + chunk(b"IHDR", struct.pack(">IIBBBBB", w, h, 8, 2, 0, 0, 0))
            + chunk(b"IDAT", zlib.compress(raw)) + chunk(b"IEND", b""))


def gif(w=8, h=8):
    """A grey w x h GIF; its LZW data sends a clear code before each pixel, so codes stay 3 bits."""
    bits, n = 0, 0
    for code in [4, 0] * (w * h) + [5]:  # clear, colour 0, ..., end of information
        bits |= code << n
        n += 3
    data = bits.to_bytes((n + 7) // 8, "little")
    blocks = b"".join(bytes([len(data[i:i + 255])]) + data[i:i + 255] for i in range(0, len(data), 255))
    return (b"GIF89a" + struct.pack("<HHBBB", w, h, 0x80, 0, 0) + b"\xc0\xc0\xc0\xff\xff\xff"
            + b"," + struct.pack("<HHHHB", 0, 0, w, h, 0) + b"\x02" + blocks + b"\x00;")


class Handler(BaseHTTPRequestHandler):
    timeout = 60

    def send(self, code, ctype, body):
        self.send_response(code)
        self.send_header("Content-Type", ctype)
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        self.wfile.write(body)

    def page(self, title, text, code=200):
        body = "<!DOCTYPE html>\n<html><head><meta charset=\"utf-8\"><title>%s</title></head>" \
               "<body><h1>%s</h1><p>%s</p></body></html>\n" % (html.escape(title), html.escape(title),
                                                              html.escape(text))
        self.send(code, "text/html; charset=utf-8", body.encode("utf-8"))

    def do_GET(self):
        url = urlsplit(self.path)
        path = unquote(url.path)
        host = (self.headers.get("Host") or HOSTS[0]).split(":")[0]
        if path == "/software/jalnodor.ver":
            self.send(200, "text/plain", server_version().encode("ascii"))
        elif path == "/search/DstItemSearch.php":
            self.search(parse_qs(url.query, encoding="euc-jp", errors="replace"))
        elif path.startswith("/navi/"):
            name, full = path[6:], os.path.join(NAVI_DIR, path[6:])
            if "/" in name or ".." in name or not os.path.isfile(full):
                return self.page("404 Not Found", path, 404)
            with open(full, "rb") as f:
                self.send(200, "text/plain; charset=EUC-JP", f.read())
        elif path in IMAGES:
            self.send(200, "image/png", png(path))
        elif path == "/imgs/no_image.gif":
            self.send(200, "image/gif", gif())
        elif re.search(r"\.(png|gif|jpe?g)$", path, re.I):
            self.page("404 Not Found", path, 404)
        else:
            self.page(host, "Page %s of %s" % (self.path, host))

    def search(self, q):
        navi = q.get("navi", [""])[0]
        keyword = q.get("keyword", [""])[0]
        try:
            cat = int(q.get("category", ["0"])[0])
        except ValueError:
            cat = 0
        if cat not in GENRES:
            cat = 0
        if not navi or "/" in navi or ".." in navi:
            return self.page("400 Bad Request", "bad navi name", 400)
        delay = float(os.environ.get("JALNODOR_NAVI_DELAY", "3"))
        timer = threading.Timer(delay, write_results, (navi, cat, keyword))
        timer.daemon = True
        timer.start()
        self.page("検索: " + keyword, "genre %d, results as /navi/%s.tsv" % (cat, navi))


def make_cert(cert, key):
    # Mono's trust store names a certificate by its subject, so each new one gets its own.
    subject = "/CN=JalnoDor stub server " + os.urandom(4).hex()
    subprocess.run(["openssl", "req", "-x509", "-newkey", "rsa:2048", "-nodes", "-sha256",
                    "-days", "7300", "-keyout", key, "-out", cert, "-subj", subject,
                    "-addext", "basicConstraints=critical,CA:TRUE",
                    "-addext", "subjectAltName=" + ",".join("DNS:" + h for h in HOSTS)],
                   check=True, stdout=subprocess.DEVNULL, stderr=subprocess.DEVNULL)


if __name__ == "__main__":
    os.makedirs(NAVI_DIR, exist_ok=True)
    cert, key = os.path.join(STUB_DIR, "cert.pem"), os.path.join(STUB_DIR, "key.pem")
    if not os.path.exists(cert):
        make_cert(cert, key)
    ctx = ssl.SSLContext(ssl.PROTOCOL_TLS_SERVER)
    ctx.load_cert_chain(cert, key)
    server = ThreadingHTTPServer(("127.0.0.1", 443), Handler)
    # The handshake runs in each request's thread, so a silent client cannot stop the others.
    server.socket = ctx.wrap_socket(server.socket, server_side=True, do_handshake_on_connect=False)
    server.serve_forever()
