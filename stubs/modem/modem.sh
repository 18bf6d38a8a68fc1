#!/usr/bin/env bash
# Stand-in for a GSM modem on COM<n>: links a pty as <dir>/COM<n> (Mono's SerialPort opens
# "COM<n>" relative to the program's working directory) and prints everything the program writes
# to it: the AT commands and the message text. The program needs modemlines.so preloaded
# (LD_PRELOAD) to set the modem lines on the pty.   Usage: modem.sh <dir> <n>
exec socat -u pty,raw,echo=0,link="$1/COM$2" STDOUT
