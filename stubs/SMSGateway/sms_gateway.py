#!/usr/bin/env python3
"""Stand-in for the SMS gateway web service that WatchDog's SMSAPI (CAlerter.vb) calls at
My.Settings.SMSAPIUrl, and for its key purchase page (My.Settings.BuySMSURL), which here is a billing
stand-in: it always answers that payment is not available and issues no key.

Listens on 127.0.0.1 only. Keys and their credits are given at start; sent messages are appended to a
text file. Protocol (lines separated by CRLF):
  smsapi.aspx?op=2&sk=KEY[&sk=KEY...]          -> "key:credits" for each known key
  smsapi.aspx?op=1&a=APPID&sk=KEY...&to=PHONE&text=TEXT&from=SENDER
                                               -> SMSResponseCode; on OK also the count sent and
                                                  "key:credits" for each key supplied
  buy                                          -> unpaid page, no key

Usage: sms_gateway.py --port 8088 --key ABCD-1234:10 [--key ...] --messages /tmp/sms.txt
"""
import argparse
import datetime
import re
from http.server import BaseHTTPRequestHandler, HTTPServer
from urllib.parse import parse_qs, urlsplit

# SMSAPI.SMSResponseCode
OK, SEND_ERROR, INVALID_PARAMETER, NO_VALID_KEYS, NO_SMS_LEFT = 0, 1, 2, 3, 4
MESSAGE_TOO_LONG, INVALID_PHONE, INVALID_OPERATION = 6, 7, -1
MAX_TEXT = 160
PHONE = re.compile(r"^\+?\d{7,15}$")

UNPAID_PAGE = ("<html><head><title>Buy SMS credits</title></head><body>"
               "<h1>Payment is not available</h1>"
               "<p>This purchase page is a billing stand-in. Nothing was paid, so no SMS key was issued.</p>"
               "</body></html>")


def norm(key):
    return key.replace("-", "").strip()


class Gateway(BaseHTTPRequestHandler):
    keys = {}          # server spelling -> credits
    messages = None    # path of the file the messages are recorded to

    def find(self, supplied):
        """Known keys among those supplied (matched without dashes), in server spelling."""
        found = []
        for s in supplied:
            for k in self.keys:
                if norm(k) == norm(s) and k not in found:
                    found.append(k)
        return found

    def answer(self, lines, ctype="text/plain"):
        body = "".join(str(line) + "\r\n" for line in lines).encode("utf-8")
        self.send_response(200)
        self.send_header("Content-Type", ctype + "; charset=utf-8")
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        self.wfile.write(body)

    def do_GET(self):
        url = urlsplit(self.path)
        if url.path.rstrip("/").endswith("/buy"):
            return self.answer([UNPAID_PAGE], "text/html")
        if not url.path.endswith("smsapi.aspx"):
            return self.send_error(404)
        q = parse_qs(url.query, keep_blank_values=True)
        op = q.get("op", [""])[0]
        known = self.find(q.get("sk", []))
        if op == "2":
            return self.answer(["%s:%d" % (k, self.keys[k]) for k in known])
        if op != "1":
            return self.answer([INVALID_OPERATION])
        self.answer(self.send_sms(q, known))

    def send_sms(self, q, known):
        phone, text, sender, app = (q.get(n, [""])[0] for n in ("to", "text", "from", "a"))
        if not phone or not text or not app.isdigit():
            return [INVALID_PARAMETER]
        if not known:
            return [NO_VALID_KEYS]
        if not PHONE.match(re.sub(r"[\s()-]", "", phone)):
            return [INVALID_PHONE]
        if len(text) > MAX_TEXT:
            return [MESSAGE_TOO_LONG]
        payer = next((k for k in known if self.keys[k] > 0), None)
        if payer is None:
            return [NO_SMS_LEFT]
        try:
            with open(self.messages, "a", encoding="utf-8") as f:
                f.write("%s\tto=%s\tfrom=%s\tkey=%s\ttext=%s\n" % (
                    datetime.datetime.now().isoformat(" ", "seconds"), phone, sender, payer,
                    text.replace("\r", "\\r").replace("\n", "\\n")))
        except OSError:
            return [SEND_ERROR]
        self.keys[payer] -= 1
        return [OK, 1] + ["%s:%d" % (k, self.keys[k]) for k in known]


def main():
    p = argparse.ArgumentParser(description="SMS gateway stand-in on 127.0.0.1")
    p.add_argument("--port", type=int, default=8088)
    p.add_argument("--key", action="append", default=[], metavar="KEY:CREDITS")
    p.add_argument("--messages", default="sms_messages.txt", help="file the sent messages are appended to")
    a = p.parse_args()
    for spec in a.key:
        key, credits = spec.rsplit(":", 1)
        Gateway.keys[key] = int(credits)
    Gateway.messages = a.messages
    server = HTTPServer(("127.0.0.1", a.port), Gateway)
    print("SMS gateway stand-in on http://127.0.0.1:%d/ (messages to %s)" % (a.port, a.messages), flush=True)
    server.serve_forever()


if __name__ == "__main__":
    main()
