#!/usr/bin/env python3
"""Stand-in for a door controller (a device), for runs and tests of TransactionServer.

  controller.py event  --ip 127.0.0.5 --mac 00-0A-00-00-00-05 --door 1 --card 123 --code 30
        sends one controller event (code in hex, as the controller reports it) to the SDK on
        127.0.0.1:2007 (--sdk host:port), from the controller's own loopback address.
  controller.py listen --ip 127.0.0.5 [--cards FILE]
        listens on UDP <ip>:2003 and prints the date/time and delete-visitor-card packets that the
        program sends, with their fields; answers the SDK's card-database queries from FILE, a
        list of "card timezone" lines.
"""
import argparse, datetime, socket, sys


def send_event(a):
    t = datetime.datetime.strptime(a.time, '%Y-%m-%d %H:%M:%S') if a.time else datetime.datetime.now()
    msg = 'EVENT %s %d %d %d %d %d %d %d %d %d %d' % (a.mac, a.door, t.year, t.month, t.day, t.hour,
                                                     t.minute, t.second, a.card, int(a.code, 16), a.ptr)
    host, port = a.sdk.split(':')
    s = socket.socket(socket.AF_INET, socket.SOCK_DGRAM)
    s.bind((a.ip, 0))
    s.sendto(msg.encode(), (host, int(port)))
    print(msg)


def checksum_ok(p):
    return len(p) > 4 and (p[2] << 8) + p[3] == sum(p[4:])


def listen(a):
    cards = {}
    if a.cards:
        for line in open(a.cards):
            f = line.split()
            if len(f) == 2:
                cards[int(f[0])] = f[1]
    s = socket.socket(socket.AF_INET, socket.SOCK_DGRAM)
    s.bind((a.ip, 2003))
    print('LISTENING %s:2003' % a.ip, flush=True)
    while True:
        p, src = s.recvfrom(1024)
        if p[:7] == b'GETCARD':
            _, door, card = p.decode().split()
            card = int(card)
            reply = 'CARD %d %s' % (card, cards[card]) if card in cards else 'NOCARD %d' % card
            s.sendto(reply.encode(), src)
            print('GETCARD door=%s card=%d -> %s' % (door, card, reply), flush=True)
        elif len(p) == 16 and p[6] == 48:
            print('DATETIME from %s %04d-%02d-%02d %02d:%02d:%02d checksum=%s' % (
                src[0], (p[9] << 8) + p[10], p[11], p[12], p[13], p[14], p[15],
                'ok' if checksum_ok(p) else 'bad'), flush=True)
        elif len(p) == 13 and p[6] == 52:
            card = int.from_bytes(p[9:13], 'big')
            print('DELETECARD from %s card=%d checksum=%s' % (src[0], card, 'ok' if checksum_ok(p) else 'bad'),
                  flush=True)
        else:
            print('UNKNOWN from %s %s' % (src[0], p.hex()), flush=True)


def main():
    ap = argparse.ArgumentParser()
    sub = ap.add_subparsers(dest='cmd', required=True)
    e = sub.add_parser('event')
    e.add_argument('--ip', default='127.0.0.2')
    e.add_argument('--mac', required=True)
    e.add_argument('--door', type=int, default=1)
    e.add_argument('--card', type=int, required=True)
    e.add_argument('--code', required=True)
    e.add_argument('--time', help='YYYY-MM-DD HH:MM:SS, default now')
    e.add_argument('--ptr', type=int, default=1)
    e.add_argument('--sdk', default='127.0.0.1:2007')
    l = sub.add_parser('listen')
    l.add_argument('--ip', default='127.0.0.2')
    l.add_argument('--cards')
    a = ap.parse_args()
    try:
        send_event(a) if a.cmd == 'event' else listen(a)
    except KeyboardInterrupt:
        sys.exit(0)


if __name__ == '__main__':
    main()
