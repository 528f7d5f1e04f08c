#!/usr/bin/python3
"""Stand-in for the Lanlavik PMS interface (SOAP 1.1, document/literal) that TorriVel.exe calls:
a small HTTP server of Python's standard library on 127.0.0.1 only. It answers the operations the
program calls, from the hotel file it is given, and records what it receives:

  ReadPendingBookings   the bookings not committed yet (all of them committed at once when
                        commitAutomatically is true)
  CommitBookings        marks the given booking UIDs as committed; true when all were pending
  ReadRooms             the rooms of the hotel file
  WriteDateSpanRateDetails  stores availability, price and minimum stay per room and day

Every call must carry the AccessHeader; with PropertyID/PropertyPassword in the hotel file these
must match, else the answer is a SOAP fault. The hotel file is JSON:

  {"PropertyID": 4711, "PropertyPassword": "...",
   "Rooms": [{"UID": 101, "Name": "Doppelzimmer", "Category": "DoubleRoom"}, ...],
   "Bookings": [{"UID": 9001, "Status": "Active", "Type": "Normal", "Created": "...",
                 "Customer": {...}, "Guests": [...], "Channel": {"UID": 1, "Name": "..."},
                 "Rooms": [{"UID": 101, "Name": "...", "Nights": [{"Date": "...",
                            "Rates": [{"UID": 1, "Name": "...", "Quantity": 1, ...}]}]}],
                 "AddOns": [...], "ThirdPartyAddOns": [...]}, ...]}

with the member names of the service's types; a booking is sent as it is given. More bookings can
be handed in while it runs with POST /bookings (a JSON object or list). GET /state answers the
pending and committed UIDs and the availability received, as JSON. Every call received is
printed as one JSON line and, with --log FILE, appended to it.

    /usr/bin/python3 torrivelservice.py HOTEL.json [--port 8021] [--log FILE]
"""
import argparse
import datetime
import json
import threading
import xml.etree.ElementTree as ET
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer

SOAP = "http://schemas.xmlsoap.org/soap/envelope/"
XSI = "http://www.w3.org/2001/XMLSchema-instance"
NS = "http://www.lanlavik.de/"
# The envelope is written with the prefix soap:, the one the fault code "soap:Client" names.
ET.register_namespace("soap", SOAP)

ADDRESS = ["Street", "ZipCode", "City", "State", "Country", "CountryAsIso3662", "Phone", "Phone2",
           "Mobile", "Mobile2", "Fax", "Fax2", "Email", "Email2", "Url", "Url2"]
GUEST = ["Salutation", "Title", "ForeName", "MiddleName", "FamilyName", "Company", "Address"]
ROOM = ["RoomID", "Content", "Images", "UID", "Category", "Name", "SystemName", "PMSCode",
        "Occupancy", "MinPrice", "MaxPrice", "Classification", "MinOccupancy", "MaxOccupancy"]
# Element order of each type (base type's members first), as the serializer of the client reads.
ORDER = {
    "Reservation": ["UID", "RefUID", "ProptertyID", "Status", "Type", "Created", "Sums", "Currency",
                    "LanguageAsIso6392", "Title", "Customer", "Guests", "Comments", "Channel",
                    "Agent", "Options", "ExternalData", "Rooms", "AddOns", "ThirdPartyAddOns"],
    "ReservationSums": ["SumTotal", "SumRooms", "SumAddOns", "SumThirdPartyAddOns"],
    "ReservationGuest": GUEST,
    "ReservationCustomer": GUEST + ["LanguageAsIso6392", "CreditCard"],
    "ReservationAddress": ADDRESS,
    "CreditCard": ["CardType", "Number", "NumberMasked", "Cvc", "ValidUntilMonth", "ValidUntilYear",
                   "Owner"],
    "ReservationChannel": ["UID", "Name"],
    "ReservationAgent": ["UID", "Name"],
    "ReservationOptions": ["SmokingPreference", "TravelReason", "ArrivalTime", "NewsletterSubscribed"],
    "ReservationExternalData": ["Number", "RateCode", "UniqueID", "HasCancellationFees",
                                "CancellationPeriod", "CancellationValue", "CancellationValueType",
                                "Agency"],
    "ReservationExternalAgent": ["IATA", "TravelAgent", "Address"],
    "Room": ROOM,
    "ReservationRoom": ROOM + ["Nights"],
    "ReservationNight": ["Date", "Rates"],
    "ReservationRate": ["UID", "Name", "PricePerPiece", "Code", "Quantity", "NumberOfPersons",
                        "Price", "MinAge", "MaxAge"],
    "ReservationAddOn": ["UID", "Category", "Name", "PrimarySelected", "SecondarySelected",
                         "PricePerPiece", "Price", "Date"],
    "ReservationThirdPartyAddOn": ["Category", "Description", "Price"],
}
MEMBER_TYPE = {"Sums": "ReservationSums", "Customer": "ReservationCustomer",
               "Address": "ReservationAddress", "CreditCard": "CreditCard",
               "Channel": "ReservationChannel", "Agent": "ReservationAgent",
               "Options": "ReservationOptions", "ExternalData": "ReservationExternalData",
               "Agency": "ReservationExternalAgent"}
ARRAY_ITEM = {"Guests": "ReservationGuest", "Rooms": "ReservationRoom", "Nights": "ReservationNight",
              "Rates": "ReservationRate", "AddOns": "ReservationAddOn",
              "ThirdPartyAddOns": "ReservationThirdPartyAddOn"}


def q(name):
    return "{%s}%s" % (NS, name)


def text_of(value):
    if isinstance(value, bool):
        return "true" if value else "false"
    return str(value)


def put(parent, name, value, typename=None):
    """Writes value as element name under parent: objects member by member in their type's order,
    lists as arrays of their item type, None as a nil element."""
    el = ET.SubElement(parent, q(name))
    if value is None:
        el.set("{%s}nil" % XSI, "true")
    elif isinstance(value, list):
        item = ARRAY_ITEM.get(name, typename)
        for v in value:
            put(el, item, v, item)
    elif isinstance(value, dict):
        typename = typename or MEMBER_TYPE.get(name, name)
        order = ORDER.get(typename, [])
        for key in order + [k for k in value if k not in order]:
            if key in value:
                put(el, key, value[key], MEMBER_TYPE.get(key))
    else:
        el.text = text_of(value)
    return el


def value_of(el):
    """An element read back as JSON-like data (for the record)."""
    if el.get("{%s}nil" % XSI) == "true":
        return None
    children = list(el)
    if not children:
        return el.text or ""
    names = [c.tag.split("}")[-1] for c in children]
    if len(set(names)) == 1 and len(names) > 1 or names[0] in ("int", "DateSpanRateDetail", "DayRateDetail"):
        return [value_of(c) for c in children]
    return {n: value_of(c) for n, c in zip(names, children)}


class Service:
    def __init__(self, hotel):
        self.hotel = hotel
        self.pending = list(hotel.get("Bookings", []))
        self.committed = []
        self.availability = {}
        self.lock = threading.Lock()

    def state(self):
        return {"pending": [b.get("UID") for b in self.pending], "committed": self.committed,
                "availability": self.availability}

    def check_access(self, header):
        want_id = self.hotel.get("PropertyID")
        want_pw = self.hotel.get("PropertyPassword")
        if header is None:
            return "AccessHeader fehlt"
        if want_id is not None and str(header.get("PropertyID")) != str(want_id):
            return "Unbekannte PropertyID " + str(header.get("PropertyID"))
        if want_pw is not None and header.get("PropertyPassword") != want_pw:
            return "Falsches Passwort für PropertyID " + str(want_id)
        return None

    def call(self, op, args):
        """Runs one operation; returns the result element's value and its array item type."""
        if op == "ReadPendingBookings":
            bookings = list(self.pending)
            if args.get("commitAutomatically") == "true":
                self.committed += [b.get("UID") for b in bookings]
                self.pending = []
            return bookings, "Reservation"
        if op == "CommitBookings":
            ids = args.get("reservationIds") or []
            if not isinstance(ids, list):
                ids = [ids]
            ok = True
            for uid in ids:
                found = [b for b in self.pending if str(b.get("UID")) == str(uid)]
                if not found:
                    ok = False
                for b in found:
                    self.pending.remove(b)
                    self.committed.append(b.get("UID"))
            return ok, None
        if op == "ReadRooms":
            return self.hotel.get("Rooms", []), "Room"
        if op == "WriteDateSpanRateDetails":
            room = str(args.get("roomID"))
            spans = args.get("dateSpanRateDetails") or []
            if isinstance(spans, dict):
                spans = [spans]
            days = self.availability.setdefault(room, {})
            for span in spans:
                day = datetime.date.fromisoformat(span["From"][:10])
                until = datetime.date.fromisoformat(span["Until"][:10])
                while day <= until:
                    days[day.isoformat()] = {k: span.get(k) for k in ("Available", "Price", "MinStay")}
                    day += datetime.timedelta(days=1)
            return True, None
        raise KeyError(op)


def main():
    parser = argparse.ArgumentParser(description=__doc__.splitlines()[0])
    parser.add_argument("hotel")
    parser.add_argument("--port", type=int, default=8021)
    parser.add_argument("--log")
    args = parser.parse_args()
    with open(args.hotel, encoding="utf-8") as f:
        service = Service(json.load(f))

    class Handler(BaseHTTPRequestHandler):
        def send(self, status, data, ctype):
            self.send_response(status)
            self.send_header("Content-Type", ctype)
            self.send_header("Content-Length", str(len(data)))
            self.end_headers()
            self.wfile.write(data)

        def envelope(self):
            env = ET.Element("{%s}Envelope" % SOAP)
            return env, ET.SubElement(env, "{%s}Body" % SOAP)

        def fault(self, message):
            env, body = self.envelope()
            f = ET.SubElement(body, "{%s}Fault" % SOAP)
            ET.SubElement(f, "faultcode").text = "soap:Client"
            ET.SubElement(f, "faultstring").text = message
            self.send(500, ET.tostring(env, encoding="utf-8", xml_declaration=True),
                      "text/xml; charset=utf-8")

        def record(self, rec):
            line = json.dumps(rec, ensure_ascii=False)
            print(line, flush=True)
            if args.log:
                with open(args.log, "a", encoding="utf-8") as log:
                    log.write(line + "\n")

        def do_GET(self):
            if self.path != "/state":
                return self.send(404, b"not found", "text/plain")
            with service.lock:
                data = json.dumps(service.state()).encode("utf-8")
            self.send(200, data, "application/json")

        def do_POST(self):
            body = self.rfile.read(int(self.headers.get("Content-Length", 0)))
            if self.path == "/bookings":
                given = json.loads(body)
                with service.lock:
                    service.pending += given if isinstance(given, list) else [given]
                self.record({"admin": "bookings", "body": given})
                return self.send(200, b"{}", "application/json")
            try:
                env = ET.fromstring(body)
                header_el = env.find("{%s}Header/%s" % (SOAP, q("AccessHeader")))
                call = list(env.find("{%s}Body" % SOAP))[0]
            except (ET.ParseError, IndexError, TypeError):
                return self.fault("Anfrage nicht lesbar")
            op = call.tag.split("}")[-1]
            header = value_of(header_el) if header_el is not None else None
            call_args = {c.tag.split("}")[-1]: value_of(c) for c in call}
            self.record({"operation": op, "header": header, "args": call_args})
            with service.lock:
                denied = service.check_access(header)
                if denied:
                    return self.fault(denied)
                try:
                    result, item = service.call(op, call_args)
                except KeyError:
                    return self.fault("Unbekannte Operation " + op)
            env, soap_body = self.envelope()
            response = ET.SubElement(soap_body, q(op + "Response"))
            put(response, op + "Result", result, item)
            self.send(200, ET.tostring(env, encoding="utf-8", xml_declaration=True),
                      "text/xml; charset=utf-8")

        def log_message(self, format, *values):
            pass

    ThreadingHTTPServer(("127.0.0.1", args.port), Handler).serve_forever()


if __name__ == "__main__":
    main()
