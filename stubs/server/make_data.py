#!/usr/bin/env python3
"""Makes the update server stand-in's data in stubs/server/data/autoUpdate/: for each game version,
VERSION/package.zip holding the game stand-in built at that version as "Ember Online.tmp" and a data
file, game.dat; and eo.version, one line a version, newest first, "version|MD5 of package.zip|MD5 of
Ember Online.tmp", then the launcher's own version (Version in src/Launcher.vbproj). Once, it also
makes the certificate and key for updates.example that server.py answers TLS with, in
stubs/server/tls/."""
import hashlib, os, re, subprocess, zipfile

VERSIONS = ["1.0.1.0", "1.0.2.0"]
md5 = lambda data: hashlib.md5(data).hexdigest()
stubs = os.path.dirname(os.path.dirname(os.path.abspath(__file__)))
out = os.path.join(stubs, "server", "data", "autoUpdate")
launcher = re.search(r"<Version>(.*)</Version>", open(os.path.join(stubs, "..", "src", "Launcher.vbproj")).read()).group(1)
lines = [launcher]
tls = os.path.join(stubs, "server", "tls")
if not os.path.exists(os.path.join(tls, "cert.pem")):
    os.makedirs(tls, exist_ok=True)
    subprocess.run(["openssl", "req", "-x509", "-newkey", "rsa:2048", "-nodes", "-days", "3650", "-subj", "/CN=updates.example",
                    "-addext", "subjectAltName=DNS:updates.example", "-addext", "basicConstraints=critical,CA:FALSE",
                    "-keyout", os.path.join(tls, "key.pem"), "-out", os.path.join(tls, "cert.pem")], check=True, capture_output=True)
for version in VERSIONS:
    build = os.path.join(stubs, "Game", "bin", version)
    subprocess.run(["dotnet", "build", os.path.join(stubs, "Game"), "-nologo", "-v", "q", "-p:Version=" + version, "-o", build], check=True)
    exe = open(os.path.join(build, "Ember Online.exe"), "rb").read()
    package = os.path.join(out, version, "package.zip")
    os.makedirs(os.path.dirname(package), exist_ok=True)
    with zipfile.ZipFile(package, "w") as z:
        z.writestr("Ember Online.tmp", exe)
        z.writestr("game.dat", "Ember Online data " + version)
    lines.insert(0, "|".join([version, md5(open(package, "rb").read()), md5(exe)]))
with open(os.path.join(out, "eo.version"), "w", newline="") as f:
    f.write("\r\n".join(lines))
