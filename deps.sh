# Installs the Debian packages that the program and its tests need, when they are absent:
# Mono (runs the net48 build and Windows Forms), Xvfb with xauth (a virtual display for
# xvfb-run) and the IPAmj明朝 font.
missing=$(for p in mono-complete xvfb xauth fonts-ipamj-mincho; do dpkg -s "$p" >/dev/null 2>&1 || echo "$p"; done)
if [ -n "$missing" ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $missing >/dev/null
fi
