#!/usr/bin/env python3
r"""Stand-in for the platform's serial controller (not the real board).

Creates the serial port the settings name (COM3 -> the file COM3 in the program's folder, where
Mono opens it) as one end of a socat pseudo-terminal pair, and acts as the device on the other
end: every frame the program writes is logged as one line (time, text), and the "INF" probe of
SerialInterface.GetConnectedDevices is answered with the five-character serial.
While it runs it is registered in Mono's registry as Windows' USB driver registers a device
(HKLM\SYSTEM\CurrentControlSet\Enum\USB\VID_<vid>&PID_<pid>\<serial>\Device Parameters,
PortName = the port), where SerialInterface.ComPortNamesVidPid looks for it.
The program must run with LD_PRELOAD=<this folder>/libptyioctl.so (built here on first start).

  python3 stubs/controller/controller.py GameEngine/src/bin/Debug/net48 [--port COM3] [--serial 20000] [--vid 0483] [--pid 5740] [--log FILE]
"""
import argparse, os, select, shutil, signal, subprocess, sys, time

ap = argparse.ArgumentParser()
ap.add_argument('dir', help="the program's folder")
ap.add_argument('--port', default='COM3')
ap.add_argument('--serial', default='20000', help='answer to INF: device tile, any, interface, any, any')
ap.add_argument('--vid', default='0483')
ap.add_argument('--pid', default='5740')
ap.add_argument('--log', help='default: <dir>/<port>.log')
a = ap.parse_args()

here = os.path.dirname(os.path.abspath(__file__))
lib = os.path.join(here, 'libptyioctl.so')
if not os.path.exists(lib):
    subprocess.check_call(['gcc', '-shared', '-fPIC', '-o', lib, os.path.join(here, 'ptyioctl.c'), '-ldl'])

port = os.path.join(os.path.abspath(a.dir), a.port)
device = port + '.device'
for p in (port, device):
    if os.path.lexists(p):
        os.remove(p)
socat = subprocess.Popen(['socat', 'pty,raw,echo=0,link=' + port, 'pty,raw,echo=0,link=' + device])
while not (os.path.exists(port) and os.path.exists(device)):
    time.sleep(0.05)
# Holding the program's end open keeps the pair alive while the program closes and reopens it.
keep = os.open(port, os.O_RDWR | os.O_NOCTTY)
fd = os.open(device, os.O_RDWR | os.O_NOCTTY)
log = open(a.log or port + '.log', 'a', buffering=1)
# Mono keeps a key as a folder (lower case) with a values.xml.
usb = os.path.join(os.environ.get('MONO_REGISTRY_PATH', '/etc/mono/registry'), 'LocalMachine', 'system', 'currentcontrolset', 'enum', 'usb',
                   ('vid_%s&pid_%s' % (a.vid, a.pid)).lower())
params = os.path.join(usb, a.serial.lower(), 'device parameters')
os.makedirs(params, exist_ok=True)
with open(os.path.join(params, 'values.xml'), 'w') as f:
    f.write('<values>\n<value name="PortName"\ntype="string">%s</value>\n</values>\n' % a.port)
print('controller on %s, serial %s, frames to %s; run the program with LD_PRELOAD=%s' % (port, a.serial, log.name, lib), flush=True)
signal.signal(signal.SIGTERM, lambda *_: sys.exit(0))
try:
    while socat.poll() is None:
        if not select.select([fd], [], [], 0.5)[0]:
            continue
        data = os.read(fd, 4096)
        log.write('%.3f %s\n' % (time.time(), data.decode('latin-1')))
        if b'INF' in data:
            os.write(fd, a.serial.encode('ascii'))
except KeyboardInterrupt:
    pass
finally:
    socat.terminate()
    shutil.rmtree(usb, ignore_errors=True)
