#!/usr/bin/env bash
# Stand-in für den seriellen NFC-Ordercard-Leser, mit dem OrdercardDriverNFC2 (GALVONIA.OrdercardLibrary) spricht.
# socat legt ein Pseudo-Terminal-Paar an: PORT ist die Seite für das Programm, PORT.geraet die
# Seite des Lesers. Der Leser quittiert CMD_OC_ON und CMD_ISO_ON mit ACK_..., und SEKUNDEN nach
# jedem CMD_OC_ON liegt die Karte auf: er sendet EVT_OC_READ_<KARTE>_<Prüfsumme>. Die Prüfsumme
# ist wie in OrdercardDriverNFC2 die Bytesumme mod 256, zweistellig hex, mit vertauschten Halbbytes.
# Was der Leser empfängt und sendet, steht in ordercardreader.log im Arbeitsverzeichnis.
#
# Aufruf: ordercardreader.sh PORT KARTE [SEKUNDEN]   z.B.  ordercardreader.sh COM5 04A1B2C3D4E5F6 2
# Beenden mit Strg+C (oder SIGTERM).
set -u
if [ $# -lt 2 ] || ! [[ $2 =~ ^([0-9A-Fa-f]{2})+$ ]]; then
  echo "Aufruf: $0 PORT KARTE(hex, gerade Stellenzahl) [SEKUNDEN]" >&2
  exit 2
fi
port=$1
karte=${2^^}
warten=${3:-2}
geraet="$port.geraet"
log=ordercardreader.log

summe=0
for ((i = 0; i < ${#karte}; i += 2)); do summe=$((summe + 16#${karte:i:2})); done
pruefsumme=$(printf '%02X' $((summe % 256)))
pruefsumme=${pruefsumme:1:1}${pruefsumme:0:1}

rm -f "$port" "$geraet"
socat pty,raw,echo=0,link="$port" pty,raw,echo=0,link="$geraet" &
socat_pid=$!
trap 'kill $socat_pid 2>/dev/null; rm -f "$port" "$geraet"' EXIT
trap 'exit 0' INT TERM
while [ ! -e "$port" ] || [ ! -e "$geraet" ]; do sleep 0.05; done
exec 3<>"$geraet"
echo "Leser bereit an $port, Karte $karte" | tee -a "$log"

senden() {
  printf '%s\n' "$1" >&3
  echo "$(date +%T) gesendet:  $1" >>"$log"
}

while IFS= read -r zeile <&3; do
  zeile=${zeile%$'\r'}
  echo "$(date +%T) empfangen: $zeile" >>"$log"
  case "$zeile" in
    CMD_OC_ON)
      senden ACK_CMD_OC_ON
      sleep "$warten"
      senden "EVT_OC_READ_${karte}_${pruefsumme}" ;;
    CMD_ISO_ON)
      senden ACK_CMD_ISO_ON ;;
  esac
done
