#!/usr/bin/python3
"""Stand-in for the payment service (PayPal Here tabs, its OAuth token service) and the geocoder
that PayPal.exe calls: a small HTTP server of Python's standard library on 127.0.0.1 only. The
program reaches it through PaypalConfig.Server, which takes the place of the hosts it names (live
and sandbox alike), so only the paths count here.

It answers from the state file it is given (JSON, read again whenever it changes on disk, written
back after every change the calls make):
  clients         {client_id: client_secret}   the app credentials the token service accepts
  refresh_tokens  [token, ...]                  accounts connected earlier
  locations       [location, ...]               merchant locations ("id", "name", "address", ...)
  tabs            {location_id: [tab, ...]}     open tabs ("id", "customerName", "photoUrl", ...)
  photos          {name: base64}                served at /photos/<name>
  sales           {sale_id: sale}               payments made; a refund sets "state" "refunded"
  geocode         {"street,zip,city": [lat, lng]}
  expires_in      seconds                       the access tokens' lifetime (default 28800)
and keeps there what it hands out: codes, access_tokens, invoices, refunds.

Sign-in (/v1/authorize) is a plain stand-in: it asks nothing and sends the browser straight back
to redirect_uri with a new code. /pay never pays: the invoice stays unpaid and the answer is an
error, since payments are only what the state's "sales" hold (a test puts them there). Every
request is printed as one JSON line and, with --log FILE, appended to it.

    /usr/bin/python3 paymentservice.py --state STATE.json [--port 8090] [--log FILE]
"""
import argparse
import base64
import json
import os
import uuid
from http.server import BaseHTTPRequestHandler, HTTPServer
from urllib.parse import parse_qs, urlsplit

AUTH = "/webapps/auth/protocol/openidconnect/v1/"
HERE = "/webapps/hereapi/merchant/v1/"
SALE = "/v1/payments/sale/"


def main():
    parser = argparse.ArgumentParser(description=__doc__.splitlines()[0])
    parser.add_argument("--state", required=True)
    parser.add_argument("--port", type=int, default=8090)
    parser.add_argument("--log")
    args = parser.parse_args()
    store = {"mtime": None, "state": {}}

    def load():
        mtime = os.stat(args.state).st_mtime_ns
        if mtime != store["mtime"]:
            with open(args.state, encoding="utf-8") as f:
                store["state"] = json.load(f)
            store["mtime"] = mtime
        return store["state"]

    def save(state):
        with open(args.state + ".tmp", "w", encoding="utf-8") as f:
            json.dump(state, f, indent=1, ensure_ascii=False)
        os.replace(args.state + ".tmp", args.state)
        store["mtime"] = os.stat(args.state).st_mtime_ns

    def new_id(prefix):
        return prefix + uuid.uuid4().hex[:12].upper()

    class Handler(BaseHTTPRequestHandler):
        def answer(self, status, obj=None, ctype="application/json", headers=()):
            data = obj if isinstance(obj, bytes) else json.dumps(obj).encode("utf-8") if obj is not None else b""
            self.send_response(status)
            self.send_header("Content-Type", ctype)
            self.send_header("Content-Length", str(len(data)))
            for k, v in headers:
                self.send_header(k, v)
            self.end_headers()
            self.wfile.write(data)

        def error(self, status, name, message):
            self.answer(status, {"name": name, "message": message})

        def handle_any(self):
            url = urlsplit(self.path)
            path, query = url.path, {k: v[0] for k, v in parse_qs(url.query).items()}
            length = int(self.headers.get("Content-Length") or 0)
            raw = self.rfile.read(length) if length else b""
            line = json.dumps({"method": self.command, "path": path, "query": query,
                               "authorization": self.headers.get("Authorization", ""),
                               "body": raw.decode("utf-8", "replace")})
            print(line, flush=True)
            if args.log:
                with open(args.log, "a", encoding="utf-8") as f:
                    f.write(line + "\n")
            state = load()
            try:
                body = json.loads(raw) if raw else {}
            except ValueError:
                return self.error(400, "MALFORMED_REQUEST", "The body is no JSON.")

            if path.startswith("/photos/") and self.command == "GET":
                photo = state.get("photos", {}).get(path[len("/photos/"):])
                if photo is None:
                    return self.error(404, "NOT_FOUND", "No such photo.")
                return self.answer(200, base64.b64decode(photo), "image/png")
            if path == "/maps/api/geocode/xml":
                return self.geocode(state, query.get("address", ""))
            if path == AUTH + "authorize":
                return self.authorize(state, query)
            if path == AUTH + "tokenservice":
                return self.token(state, query)
            token = self.headers.get("Authorization", "")
            if not token.startswith("Bearer ") or token[7:] not in state.get("access_tokens", []):
                return self.error(401, "AUTHENTICATION_FAILURE", "The access token is missing or unknown.")
            if path.startswith(SALE) and path.rstrip("/").endswith("/refund") and self.command == "POST":
                return self.refund(state, path[len(SALE):].rstrip("/")[:-len("/refund")])
            if path.startswith(HERE):
                return self.here(state, path[len(HERE):].strip("/").split("/"), body)
            self.error(404, "NOT_FOUND", "No such resource.")

        def geocode(self, state, address):
            wanted = [p.strip() for p in address.replace("+", " ").split(",")]
            for key, (lat, lng) in state.get("geocode", {}).items():
                if [p.strip() for p in key.split(",")] == wanted:
                    xml = ("<GeocodeResponse><status>OK</status><result><geometry><location><lat>%s</lat>"
                           "<lng>%s</lng></location></geometry></result></GeocodeResponse>") % (lat, lng)
                    return self.answer(200, xml.encode("utf-8"), "text/xml")
            self.answer(200, b"<GeocodeResponse><status>ZERO_RESULTS</status></GeocodeResponse>", "text/xml")

        def authorize(self, state, query):
            redirect = query.get("redirect_uri", "")
            if query.get("client_id") not in state.get("clients", {}):
                return self.answer(302, headers=[("Location", redirect + "?error=invalid_client")])
            code = new_id("C")
            state.setdefault("codes", []).append(code)
            save(state)
            self.answer(302, headers=[("Location", redirect + "?scope=openid&code=" + code)])

        def token(self, state, query):
            client = query.get("client_id")
            if client not in state.get("clients", {}) or state["clients"][client] != query.get("client_secret"):
                return self.answer(401, {"error": "invalid_client", "error_description": "Client authentication failed"})
            grant = query.get("grant_type")
            answer = {"token_type": "Bearer", "expires_in": str(state.get("expires_in", 28800))}
            if grant == "authorization_code" and query.get("code") in state.get("codes", []):
                state["codes"].remove(query["code"])
                answer["refresh_token"] = new_id("R")
                state.setdefault("refresh_tokens", []).append(answer["refresh_token"])
            elif grant != "refresh_token" or query.get("refresh_token") not in state.get("refresh_tokens", []):
                return self.answer(400, {"error": "invalid_grant", "error_description": "Code or refresh token is unknown"})
            answer["access_token"] = new_id("A")
            state.setdefault("access_tokens", []).append(answer["access_token"])
            save(state)
            self.answer(200, answer)

        def refund(self, state, sale_id):
            sale = state.get("sales", {}).get(sale_id)
            if sale is None:
                return self.error(404, "INVALID_RESOURCE_ID", "Requested resource ID was not found.")
            if sale.get("state") == "refunded":
                return self.error(400, "TRANSACTION_REFUSED", "The sale has been refunded already.")
            sale["state"] = "refunded"
            refund = {"id": new_id("RF"), "state": "completed", "sale_id": sale_id, "amount": sale.get("amount")}
            state.setdefault("refunds", []).append(refund)
            save(state)
            self.answer(201, refund)

        def here(self, state, parts, body):
            locations = state.setdefault("locations", [])
            if parts == ["invoices"] and self.command == "POST":
                invoice = dict(body, invoiceID=new_id("INV"), status="UNPAID")
                state.setdefault("invoices", []).append(invoice)
                save(state)
                return self.answer(201, {"invoiceID": invoice["invoiceID"], "status": "UNPAID"})
            if parts == ["pay"] and self.command == "POST":
                invoice = next((i for i in state.get("invoices", []) if i["invoiceID"] == body.get("invoiceId")), None)
                if invoice is None:
                    return self.error(404, "INVALID_INVOICE", "No such invoice.")
                if not any(t.get("id") == body.get("tabId") for tabs in state.get("tabs", {}).values() for t in tabs):
                    return self.error(404, "INVALID_TAB", "No such open tab.")
                return self.error(402, "PAYMENT_NOT_APPROVED", "The payment was not approved; the invoice stays unpaid.")
            if parts[0] != "locations":
                return self.error(404, "NOT_FOUND", "No such resource.")
            if len(parts) == 1:
                if self.command == "GET":
                    return self.answer(200, {"locations": locations})
                location = dict(body, id=new_id("L"))
                locations.append(location)
                save(state)
                return self.answer(201, location)
            location = next((l for l in locations if l.get("id") == parts[1]), None)
            if location is None:
                return self.error(404, "INVALID_LOCATION", "No such location.")
            if len(parts) == 3 and parts[2] == "tabs" and self.command == "GET":
                return self.answer(200, {"tabs": state.get("tabs", {}).get(parts[1], [])})
            if len(parts) == 2 and self.command == "POST":
                location.update(body, id=parts[1])
                save(state)
                return self.answer(200, location)
            if len(parts) == 2 and self.command == "DELETE":
                locations.remove(location)
                save(state)
                return self.answer(204)
            self.error(404, "NOT_FOUND", "No such resource.")

        do_GET = do_POST = do_DELETE = handle_any

        def log_message(self, *a):
            pass

    HTTPServer(("127.0.0.1", args.port), Handler).serve_forever()


if __name__ == "__main__":
    main()
