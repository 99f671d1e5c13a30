#!/usr/bin/env bash
# Stand-in für das serielle Kellnerschloss, das die Schlosstreiber von KassePelrivexBoniersystem
# (InterfaceSchloss) lesen. socat legt ein Pseudo-Terminal-Paar an: PORT ist die Seite für das Programm,
# PORT.geraet die Seite des Schlosses. Im Schloss steckt der Schlüssel SCHLUESSEL ("0": kein Schlüssel);
# das Schloss sendet ihn im Rahmen seines TYPs:
#   addimat    auf die Abfrage "1" oder "9": STX, 6 Bytes (je Ziffer ihr Wert, vorn mit 0x00 aufgefüllt),
#              ETX, XOR der 6 Bytes                            (clsSchlossAddimatAssi)
#   ads        auf die Abfrage CR: ESC "a", ein Füllzeichen, 12 Ziffern        (clsSchlossAds)
#   wmf        alle SEKUNDEN und auf die Abfragen CR und "a": STX, 3 Zeichen, EOT ("000": keiner)
#              (clsSchlossWMFneu, ClsSchlossWmFneu, ClsSchlossWmFneu2; clsSchlossWmfneu, ClsSchlossWmfalt)
#   austromat  alle SEKUNDEN: "W" und 3 Ziffern ("W000": keiner)  (clsSchlossAustromat, ClsSchlossAustromat)
#   tagkey     auf die Abfrage "I" CR LF: "g", 2 Zeichen, CR LF ("gFF": keiner)
#              (clsSchlossTagKey, ClsSchlossTagKey)
#   dialock    auf die Abfrage "?" CR: 8 Ziffern, XOR der Ziffern, CR          (clsSchlossDialock)
#   tmr900     alle SEKUNDEN: 16 Hex-Zeichen, CR LF (lauter Nullen: keiner)    (ClsSchlossTmr900)
# Was das Schloss empfängt und sendet, steht in kellnerschloss.log im Arbeitsverzeichnis.
#
# Aufruf: kellnerschloss.sh PORT TYP SCHLUESSEL [SEKUNDEN]   z.B.  kellnerschloss.sh COM3 tagkey 12
# Beenden mit Strg+C (oder SIGTERM).
set -u
aufruf() { echo "Aufruf: $0 PORT addimat|ads|wmf|austromat|tagkey|dialock|tmr900 SCHLUESSEL [SEKUNDEN]" >&2; exit 2; }
[ $# -ge 3 ] || aufruf
port=$1
typ=${2,,}
schluessel=${3^^}
takt=${4:-1}
geraet="$port.geraet"
log=kellnerschloss.log

# links mit Nullen auf n Stellen auffüllen
auffuellen() { local s=$1; while ((${#s} < $2)); do s="0$s"; done; echo "$s"; }
pruefe() { [[ $schluessel =~ $1 ]] || { echo "Schlüssel $schluessel passt nicht zu $typ" >&2; aufruf; }; }

# Rahmen als printf-Format; abfrage: die Zeichen, auf die das Schloss antwortet
abfrage=""
case $typ in
  addimat)
    pruefe '^[0-9]{1,6}$'
    code=$(auffuellen "$schluessel" 6); xor=0; rahmen='\x02'
    for ((i = 0; i < 6; i++)); do rahmen+=$(printf '\\x%02x' "${code:i:1}"); xor=$((xor ^ ${code:i:1})); done
    rahmen+='\x03'$(printf '\\x%02x' $xor); abfrage=19 ;;
  ads)
    pruefe '^[0-9]{1,12}$'
    rahmen='\x1ba '$(auffuellen "$schluessel" 12); abfrage=$'\r' ;;
  wmf)
    pruefe '^[0-9A-Z]{1,3}$'
    rahmen='\x02'$(auffuellen "$schluessel" 3)'\x04'; abfrage=$'\ra' ;;
  austromat)
    pruefe '^[0-9]{1,3}$'
    rahmen='W'$(auffuellen "$schluessel" 3) ;;
  tagkey)
    pruefe '^[0-9A-F]{1,2}$'
    if [ "$schluessel" = 0 ]; then code=FF; else code=$(auffuellen "$schluessel" 2); fi
    rahmen='g'$code'\r\n'; abfrage=I ;;
  dialock)
    pruefe '^[0-9]{1,8}$'
    code=$(auffuellen "$schluessel" 8); xor=0
    for ((i = 0; i < 8; i++)); do xor=$((xor ^ $(printf '%d' "'${code:i:1}"))); done
    rahmen=$code$(printf '\\x%02x' $xor)'\r'; abfrage='?' ;;
  tmr900)
    pruefe '^[0-9A-F]{1,16}$'
    rahmen=$(auffuellen "$schluessel" 16)'\r\n' ;;
  *) aufruf ;;
esac

rm -f "$port" "$geraet"
socat pty,raw,echo=0,link="$port" pty,raw,echo=0,link="$geraet" &
socat_pid=$!
sender_pid=""
trap 'kill $socat_pid $sender_pid 2>/dev/null; rm -f "$port" "$geraet"' EXIT
trap 'exit 0' INT TERM
while [ ! -e "$port" ] || [ ! -e "$geraet" ]; do sleep 0.05; done
exec 3<>"$geraet"
echo "Schloss $typ bereit an $port, Schlüssel $schluessel" | tee -a "$log"

senden() {
  printf "$rahmen" >&3
  echo "$(date +%T) gesendet:  $rahmen" >>"$log"
}

# Schlösser, die von sich aus melden
case $typ in
  wmf|austromat|tmr900) while sleep "$takt"; do senden; done & sender_pid=$! ;;
esac

# Byteweise lesen über od (bashs "read -n1" schaltet am Terminal CR -> LF ein).
while read -r wert; do
  zeichen=$(printf "\\x$wert")
  echo "$(date +%T) empfangen: \\x$wert" >>"$log"
  if [ -n "$zeichen" ] && [ -n "$abfrage" ] && [[ $abfrage == *"$zeichen"* ]]; then senden; fi
done < <(stdbuf -o0 od -An -v -tx1 -w1 <&3 2>/dev/null)
