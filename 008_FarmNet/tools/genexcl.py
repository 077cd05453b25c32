import glob, os, re
os.chdir('/work/wt/farmnet/008_FarmNet/src')
allf = sorted(f for f in glob.glob('**/*.vb', recursive=True) if not f.startswith(('obj/','bin/')))
keep = {'EllipticalButton.Designer.vb','EllipticalButton.vb','General_Test_Enums.vb','RelayTestFormLayout.vb','cPrinter.vb','clsFarmListDB.vb','_Cntrls_RelayTestContainer.vb',
        'frmRelays.2.Designer.vb','frmRelays.3.designer.vb','frmRelays.4.Designer.vb','frmRelays.Designer.vb','frmRelays.vb',
        'frmVelvonoLogMail.Designer.vb','frmVelvonoLogMail.vb','modEnums.vb','clsUploadSettings.vb','My/Resources/Resources.Designer.vb','My/Settings.Designer.vb','My/MyApplication.vb'}
groups = [
 ("The controller classes: each uses its controller's table part (001-005, 010, 013-015, 017-019, 021, 022, 027) and SolnoLio (025).",
  lambda f: re.match(r'(cControl|2\.23_Control|Controll\.Specification|clsGridDesiner|ControllerConfiguration\.vb)', f)),
 ("The start path: the main window, the site and the controller base class, with their globals and settings. They wait for SolnoLio (025: cTable and the alarm tables), SensorsDBManager (026: clsSensorDBManager), PlatinumPro (018: cController's ActiveAlarm) and, through clsSite.4 (which creates every cControl_*), the controller-table parts above.",
  lambda f: re.match(r'(mfrmMain|modMain|modGlobals|My/MyApplication\.Designer|clsSite|cController|clsTimers|clsXML|clsConfig|clsSettingsCopy|CollectSetting|DefaultSettings|clsPreferences|TreeViewClass|clsHistory|clsSaveAndLoad|clsCollectExcel|clsRelayTestLayoutManager)', f)),
 ("The forms the main window and the site open: they read the globals (config_set, mySite, Language) and the site, so they come in with the start path above.",
  lambda f: f.startswith('frm')),
]
out_lines = []
for comment, pred in groups:
    files = [f for f in allf if f not in keep and pred(f)]
    out_lines.append('    <!-- %s -->' % comment)
    out_lines += ['    <Compile Remove="%s" />' % f.replace('/', '\\') for f in files]
rest = [f for f in allf if f not in keep and not any(p(f) for _, p in groups)]
assert not rest, rest
block = '  <ItemGroup>\n' + '\n'.join(out_lines) + '\n  </ItemGroup>\n'
p='FarmNet.vbproj'; s=open(p).read()
s = re.sub(r'  <ItemGroup>\n    <!-- The controller classes.*?</ItemGroup>\n', '', s, flags=re.S)
s = s.replace('</Project>', block + '</Project>')
open(p,'w').write(s)
