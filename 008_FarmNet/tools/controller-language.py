#!/usr/bin/env python3
"""Writes a controller's language file (LanguageFiles/LANGUAGE_*.CSV, tab separated): the menu rows
clsControllerMenu reads (header: key, the language columns, attributes in columns 26-36; one
Menu_Item row a menu and a table, English the key the controller class selects by) up to
END_OF_MENU_ITEMS, then the texts cController.ReadCSV loads: every key the controller's tables ask
of Language(...), a key built by appending a number with the numbers 0-15."""
import re, glob, os, sys
LANGS = ["english", "spanish", "polish", "chinese", "hebrew", "russian", "portuguese", "japanese", "korean", "Romanian"]
ATTRS = ["menuid", "parentmenuid", "menulevel", "menuorder", "orderforversion", "orderformode",
         "controllerversion", "controllermode", "iconid", "andup", "controllertype"]
WIDTH = 37

def english(k):
    m = re.match(r'.*_(OFF_ON|NO_YES)(\d+)$', k)
    if m:
        i = int(m.group(2)); words = m.group(1).split('_')
        return words[i].capitalize() if i < 2 else ''
    s = re.sub(r'^[A-Z0-9]+_', '', k).replace('_', ' ')
    return re.sub(r'(?<=[a-z])(?=[A-Z])', ' ', s).strip()

def write(out, menus, sources):
    rows = []
    head = ['key'] + LANGS + [''] * (26 - 1 - len(LANGS)) + ATTRS
    rows.append(head)
    menuid = 0
    for order, (menu, items) in enumerate(menus, 1):
        menuid += 1; parent = menuid
        rows.append(['Menu_Item_%d' % parent] + [menu] * len(LANGS) + [''] * (26 - 1 - len(LANGS)) +
                    [str(parent), '0', '0', str(order), '0', '0', 'ALL', 'ALL', '0', '', 'ALL'])
        for sub, item in enumerate(items, 1):
            menuid += 1
            rows.append(['Menu_Item_%d' % menuid] + [item] * len(LANGS) + [''] * (26 - 1 - len(LANGS)) +
                        [str(menuid), str(parent), '1', str(sub), '0', '0', 'ALL', 'ALL', '0', '', 'ALL'])
    rows.append(['END_OF_MENU_ITEMS'])
    keys = {}
    for f in sources:
        t = open(f, encoding='utf-8-sig', errors='replace').read()
        for k in re.findall(r'\bLanguage(?:\.Item)?\(\s*"([A-Za-z0-9_ ]+)"\s*\)', t): keys[k] = None
        for k in re.findall(r'\bLanguage(?:\.Item)?\(\s*"([A-Za-z0-9_]+)"\s*&', t):
            if not k.startswith('Alarm_List_'):
                for i in range(16): keys[k + str(i)] = None
    for k in sorted(keys):
        rows.append([k] + [english(k)] * 19)
    open(out, 'w', encoding='utf-8').write('\n'.join('\t'.join(r) for r in rows) + '\n')

if __name__ == '__main__':
    # LANGUAGE_RSW2.CSV: the menus and table keys cControl_Rsw2 selects by, the texts of 013.
    here = os.path.dirname(os.path.abspath(__file__))
    root = os.path.join(here, '..', '..')
    write(os.path.join(here, '..', 'src', 'LanguageFiles', 'LANGUAGE_RSW2.CSV'), [
        ('Control', ['Feed Time', 'Feed Cycle', 'Augers Time', 'Light', 'System Parameters', 'Male Filling', 'Female Filling', 'Male Feeding', 'Female Feeding']),
        ('Management', ['Silo 1 Inventory', 'Silo 2 Inventory', 'Time/Date', 'Alarm Reset', 'Alarm Time', 'Growth Day & Flock', 'New Flock']),
        ('History', ['Feed Supply', 'Silo1 Filling', 'Silo2 Filling', 'Feed And Water', 'Alarms', 'Events', 'Last Batch',
                     'Silo 1 Loading and Inventory', 'Silo 2 Loading and Inventory', 'Male Consumption', 'Female Consumption']),
        ('Test', ['Relays', 'Silo 1', 'Silo 2', 'Version']),
        ('Calibration', ['Feed-1 Per Pulse', 'Feed-2 Per Pulse', 'Water Per Pulse']),
        ('Configuration', ['Relay Function', 'Silo Layout']),
    ], sorted(glob.glob(os.path.join(root, '013_RSW2Tables', 'src', '*.vb'))))
