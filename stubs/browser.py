#!/usr/bin/env python3
# Stand-in for the desktop web browser that Process.Start(url) opens (run through preload.so).
# Usage: browser.py URL. Appends URL as one line to $JALNODOR_BROWSER_LOG, then fetches the page
# as a browser would, trusting $JALNODOR_STUB_DIR/cert.pem; the page and any error are dropped.
import os
import ssl
import sys
import urllib.request

url = sys.argv[1]
log = os.environ.get("JALNODOR_BROWSER_LOG")
if log:
    with open(log, "a", encoding="utf-8", newline="\n") as f:
        f.write(url + "\n")
try:
    ctx = ssl.create_default_context(cafile=os.path.join(os.environ.get("JALNODOR_STUB_DIR", "."), "cert.pem"))
    opener = urllib.request.build_opener(urllib.request.ProxyHandler({}), urllib.request.HTTPSHandler(context=ctx))
    opener.open(url, timeout=20).read()
except Exception:
    pass
