"""Runs the test assembly with xunit's console runner under Mono and Xvfb, one process per test class (the
program's state is global, so each class starts from a fresh program), with a time limit per class; a class
with a failure is run once more on its own. Then prints 'N passed, N failed'."""
import glob, os, re, subprocess, sys, xml.etree.ElementTree as ET
runner = glob.glob(os.path.expanduser('~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe'))[0]
dll = 'tests/bin/Debug/net48/tests.dll'
classes = []
for f in sorted(glob.glob('tests/*.vb')):
    text = open(f, encoding='utf-8-sig').read()
    if '<Fact' in text:
        classes += re.findall(r'^Public Class (\w+)', text, re.M)

def run(cls):
    xml = f'tests/bin/Debug/net48/results_{cls}.xml'
    if os.path.exists(xml):
        os.remove(xml)
    try:
        rc = subprocess.call(['timeout', '600', 'xvfb-run', '-a', 'mono', '--debug', runner, dll, '-parallel', 'none',
                              '-noappdomain', '-class', cls, '-xml', xml])
    except Exception:
        rc = 1
    results = {}
    if os.path.exists(xml):
        for t in ET.parse(xml).iter('test'):
            results[t.get('name')] = t.get('result')
    ok = rc == 0 and results and all(r != 'Fail' for r in results.values())
    return ok, results

passed = failed = 0
failures = []
for cls in classes:
    ok, results = run(cls)
    if not ok:
        print(f'{cls}: failed, run again on its own')
        ok, results = run(cls)
    if not results:
        failed += 1
        failures.append(cls + ' (no result)')
    for name, result in results.items():
        if result == 'Pass':
            passed += 1
        elif result == 'Fail':
            failed += 1
            failures.append(name)
for name in failures:
    print('FAILED: ' + name)
print(f'{passed} passed, {failed} failed')
sys.exit(1 if failed or passed == 0 else 0)
