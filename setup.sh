# Installs what is missing from Debian's packages (Mono with WinForms, Xvfb, xdg-utils) and starts
# Xvfb where there is no display. Sourced by test.sh and start.sh.
missing=""
command -v mono >/dev/null || missing="$missing mono-complete"
command -v Xvfb >/dev/null || missing="$missing xvfb"
command -v xdg-open >/dev/null || missing="$missing xdg-utils"
if [ -n "$missing" ]; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq --no-install-recommends $missing >/dev/null
fi
if [ -z "${DISPLAY:-}" ]; then
  export DISPLAY=:97
  if ! pgrep -f "Xvfb :97" >/dev/null; then
    rm -f /tmp/.X97-lock /tmp/.X11-unix/X97
    Xvfb :97 -screen 0 1280x1024x24 >/dev/null 2>&1 &
    sleep 2
  fi
fi
export MONO_IOMAP=all
export TEMP="${TEMP:-/tmp}"
