"""Runs the test assembly with xunit's console runner under Mono and Xvfb, then prints 'N passed, N failed'."""
import glob, os, subprocess, sys, xml.etree.ElementTree as ET
runner = glob.glob(os.path.expanduser('~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe'))[0]
dll = 'tests/bin/Debug/net48/tests.dll'
xml = 'tests/bin/Debug/net48/results.xml'
rc = subprocess.call(['xvfb-run', '-a', 'mono', '--debug', runner, dll, '-parallel', 'none', '-noappdomain', '-xml', xml])
passed = failed = 0
if os.path.exists(xml):
    for t in ET.parse(xml).iter('test'):
        if t.get('result') == 'Pass': passed += 1
        elif t.get('result') == 'Fail': failed += 1
print(f'{passed} passed, {failed} failed')
sys.exit(1 if rc != 0 or failed or passed == 0 else 0)
