#!/usr/bin/python3
"""Stand-in for the Nordanex channel's OTA endpoint that PririBex.exe posts to: a small HTTP
server of Python's standard library on 127.0.0.1 only. It takes the form field otaRQ (OTA 2003/05
XML) at /cultswitch/processOTA and answers the three messages PririBex sends:

- OTA_PingRQ: OTA_PingRS with <Success/> and the EchoData sent.
- OTA_ReadRQ: OTA_ResRetrieveRS with <Success/> and every reservation of the --reservations file
  (a JSON list, read anew on each request) not yet delivered; each (ID, Type) pair is delivered
  once, so a later cancellation (Type 15) of a booking (Type 14) is delivered as its own entry.
- OTA_HotelInvCountNotifRQ: checks each Inventory (Start, End, InvCode, Count), records them
  and answers OTA_HotelInvCountNotifRS with <Success/>.

A request for another hotel than --hotel, a message it does not know or XML it cannot read is
answered with <Errors>. Every request received is printed as one JSON line and, with --log FILE,
appended to it.

    /usr/bin/python3 nordanexservice.py [--port 8013] [--hotel 4711] [--reservations FILE] [--log FILE]

A reservation in the file: {"ID": 5001, "Type": 14, "CreateDateTime": "2024-05-17T10:00:00",
"RoomTypeCode": 101, "RoomName": "Doppelzimmer", "NumberOfUnits": 1, "BookingCode": 1,
"AmountAfterTax": "300.00", "CurrencyCode": "EUR", "Start": "2024-06-10", "End": "2024-06-13",
"Count": 2, "Gender": "Male", "GivenName": "Max", "Surname": "Muster", "PhoneNumber": "",
"Email": "", "StreetNmbr": "", "CityName": "", "PostalCode": "", "CountryCode": "DE",
"Comment": ""}
"""
import argparse
import json
import os
import time
import xml.etree.ElementTree as ET
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import parse_qs
from xml.sax.saxutils import quoteattr

NS = "http://www.opentravel.org/OTA/2003/05"
PATH = "/cultswitch/processOTA"


def local(tag):
    return tag.rsplit("}", 1)[-1]


def find(node, name):
    return [e for e in node.iter() if local(e.tag) == name]


def cdata(text):
    return "<![CDATA[" + str(text).replace("]]>", "]]]]><![CDATA[>") + "]]>"


def answer(name, body):
    stamp = time.strftime("%Y-%m-%dT%H:%M:%S")
    return ('<?xml version="1.0" encoding="UTF-8"?>\n<%s xmlns="%s" TimeStamp="%s" Version="3.0">%s</%s>'
            % (name, NS, stamp, body, name))


def errors(name, text):
    return answer(name, '<Errors><Error Type="3">%s</Error></Errors>' % text.replace("&", "&amp;").replace("<", "&lt;"))


def reservation_xml(r):
    """One HotelReservation in the shape the OTA_ResRetrieveRS carries it."""
    a = lambda key, default="": quoteattr(str(r.get(key, default)))
    return (
        "<HotelReservation CreateDateTime=%s RoomStayReservation=\"true\">" % a("CreateDateTime")
        + "<UniqueID Type=%s ID=%s/>" % (a("Type", 14), a("ID"))
        + "<RoomStays><RoomStay>"
        + "<RoomTypes><RoomType NumberOfUnits=%s RoomTypeCode=%s><RoomDescription Name=%s/></RoomType></RoomTypes>"
        % (a("NumberOfUnits", 1), a("RoomTypeCode"), a("RoomName"))
        + "<RatePlans><RatePlan BookingCode=%s/></RatePlans>" % a("BookingCode", 0)
        + "<GuestCounts><GuestCount Count=%s/></GuestCounts>" % a("Count", 1)
        + "<TimeSpan Start=%s End=%s/>" % (a("Start"), a("End"))
        + "<Total AmountAfterTax=%s CurrencyCode=%s/>" % (a("AmountAfterTax", "0.00"), a("CurrencyCode", "EUR"))
        + "</RoomStay></RoomStays>"
        + "<ResGuests><ResGuest ResGuestRPH=\"1\"><Profiles><ProfileInfo><Profile ProfileType=\"1\">"
        + "<Customer Gender=%s><PersonName><GivenName>%s</GivenName><Surname>%s</Surname></PersonName>"
        % (a("Gender"), cdata(r.get("GivenName", "")), cdata(r.get("Surname", "")))
        + "<Telephone PhoneNumber=%s/><Email>%s</Email>" % (a("PhoneNumber"), cdata(r.get("Email", "")))
        + "<Address FormattedInd=\"false\"><StreetNmbr>%s</StreetNmbr><CityName>%s</CityName>"
        % (cdata(r.get("StreetNmbr", "")), cdata(r.get("CityName", "")))
        + "<PostalCode>%s</PostalCode><CountryName Code=%s/></Address>" % (cdata(r.get("PostalCode", "")), a("CountryCode"))
        + "</Customer></Profile></ProfileInfo></Profiles></ResGuest></ResGuests>"
        + "<ResGlobalInfo><Comments><Comment GuestViewable=\"true\"><Text>%s</Text></Comment></Comments></ResGlobalInfo>"
        % cdata(r.get("Comment", ""))
        + "</HotelReservation>"
    )


def main():
    parser = argparse.ArgumentParser(description=__doc__.splitlines()[0])
    parser.add_argument("--port", type=int, default=8013)
    parser.add_argument("--hotel", default="4711")
    parser.add_argument("--reservations")
    parser.add_argument("--log")
    args = parser.parse_args()
    delivered = set()

    def read_rq(root):
        codes = [e.get("HotelCode") for e in find(root, "HotelReadRequest")]
        if codes != [args.hotel]:
            return errors("OTA_ResRetrieveRS", "unknown hotel %s" % ",".join(str(c) for c in codes))
        given = []
        if args.reservations and os.path.exists(args.reservations):
            with open(args.reservations, encoding="utf-8") as f:
                given = json.load(f)
        new = [r for r in given if (str(r.get("ID")), str(r.get("Type", 14))) not in delivered]
        for r in new:
            delivered.add((str(r.get("ID")), str(r.get("Type", 14))))
        return answer("OTA_ResRetrieveRS",
                      "<Success/><ReservationsList>" + "".join(reservation_xml(r) for r in new) + "</ReservationsList>")

    def inv_rq(root, record):
        ids = [e.get("ID") for e in find(root, "RequestorID")]
        if ids != [args.hotel]:
            return errors("OTA_HotelInvCountNotifRS", "unknown hotel %s" % ",".join(str(i) for i in ids))
        got = []
        for inv in find(root, "Inventory"):
            ctl = find(inv, "StatusApplicationControl")
            cnt = find(inv, "InvCount")
            if len(ctl) != 1 or len(cnt) != 1 or None in (ctl[0].get("Start"), ctl[0].get("End"), ctl[0].get("InvCode")) \
                    or not str(cnt[0].get("Count", "")).lstrip("-").isdigit():
                return errors("OTA_HotelInvCountNotifRS", "incomplete Inventory")
            got.append({"InvCode": ctl[0].get("InvCode"), "Start": ctl[0].get("Start"),
                        "End": ctl[0].get("End"), "Count": int(cnt[0].get("Count"))})
        if not got:
            return errors("OTA_HotelInvCountNotifRS", "no Inventory")
        record["inventories"] = got
        return answer("OTA_HotelInvCountNotifRS", "<Success/>")

    class Handler(BaseHTTPRequestHandler):
        def do_POST(self):
            raw = self.rfile.read(int(self.headers.get("Content-Length", 0))).decode("utf-8", "replace")
            xml = parse_qs(raw, keep_blank_values=True).get("otaRQ", [""])[0]
            record = {"path": self.path, "body": xml}
            try:
                root = ET.fromstring(xml.encode("utf-8"))
                record["message"] = local(root.tag)
            except ET.ParseError as e:
                root = None
                record["message"] = ""
                text = errors("OTA_ErrorRS", "XML not readable: %s" % e)
            if root is not None:
                if self.path != PATH:
                    text = errors("OTA_ErrorRS", "unknown path " + self.path)
                elif record["message"] == "OTA_PingRQ":
                    echo = "".join(e.text or "" for e in find(root, "EchoData"))
                    text = answer("OTA_PingRS", "<Success/><EchoData>%s</EchoData>" % cdata(echo))
                elif record["message"] == "OTA_ReadRQ":
                    text = read_rq(root)
                elif record["message"] == "OTA_HotelInvCountNotifRQ":
                    text = inv_rq(root, record)
                else:
                    text = errors("OTA_ErrorRS", "unknown message " + record["message"])
            record["answer"] = text
            print(json.dumps(record), flush=True)
            if args.log:
                with open(args.log, "a", encoding="utf-8") as log:
                    log.write(json.dumps(record) + "\n")
            data = text.encode("utf-8")
            self.send_response(200)
            self.send_header("Content-Type", "text/xml; charset=utf-8")
            self.send_header("Content-Length", str(len(data)))
            self.end_headers()
            self.wfile.write(data)

        def log_message(self, format, *values):
            pass

    server = ThreadingHTTPServer(("127.0.0.1", args.port), Handler)
    print("Nordanex OTA stand-in on http://127.0.0.1:%d%s for hotel %s" % (args.port, PATH, args.hotel), flush=True)
    server.serve_forever()


if __name__ == "__main__":
    main()
