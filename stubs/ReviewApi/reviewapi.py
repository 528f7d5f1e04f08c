#!/usr/bin/python3
"""Stand-in for the review partner API that Tripadvisor.exe posts to: a small HTTP server of
Python's standard library on 127.0.0.1 only. POST /api/partner/1.0/email_requests takes one
review e-mail request as a JSON object with the X-TripAdvisor-API-Key header, stores it under a
new request id and answers 201 with the stored request as JSON. A request without a key is
answered 403, a body that is not a JSON object 400, any other path 404, each with an "error"
object. Every request received is printed as one JSON line and, with --log FILE, appended to it.

    /usr/bin/python3 reviewapi.py [--port 8088] [--log FILE]
"""
import argparse
import json
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer

BASE = "/api/partner/1.0/"


def main():
    parser = argparse.ArgumentParser(description=__doc__.splitlines()[0])
    parser.add_argument("--port", type=int, default=8088)
    parser.add_argument("--log")
    args = parser.parse_args()
    stored = []

    class Handler(BaseHTTPRequestHandler):
        def answer(self, status, obj):
            data = json.dumps(obj).encode("utf-8")
            self.send_response(status)
            self.send_header("Content-Type", "application/json")
            self.send_header("Content-Length", str(len(data)))
            self.end_headers()
            self.wfile.write(data)

        def error(self, status, message):
            self.answer(status, {"error": {"message": message, "code": str(status), "type": ""}})

        def do_POST(self):
            body = self.rfile.read(int(self.headers.get("Content-Length", 0))).decode("utf-8")
            key = self.headers.get("X-TripAdvisor-API-Key", "")
            record = {"method": "POST", "path": self.path, "key": key, "body": body}
            print(json.dumps(record), flush=True)
            if args.log:
                with open(args.log, "a", encoding="utf-8") as log:
                    log.write(json.dumps(record) + "\n")
            if self.path != BASE + "email_requests":
                return self.error(404, "unknown path " + self.path)
            if not key:
                return self.error(403, "missing API key")
            try:
                request = json.loads(body)
            except ValueError:
                request = None
            if not isinstance(request, dict):
                return self.error(400, "body is not a JSON object")
            request["request_id"] = len(stored) + 1
            stored.append(request)
            self.answer(201, request)

        def log_message(self, format, *values):
            pass

    server = ThreadingHTTPServer(("127.0.0.1", args.port), Handler)
    print("review API stand-in on http://127.0.0.1:%d%s" % (args.port, BASE), flush=True)
    server.serve_forever()


if __name__ == "__main__":
    main()
