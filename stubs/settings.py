#!/usr/bin/env python3
"""Stand-in for the law-office suite's settings: writes what the suite keeps in the registry.

It writes DATABASE as the last used database and its Verbindung values into Mono's registry
store, $HOME/.mono/registry/CurrentUser, where each key is a lower-cased folder with a
values.xml. The last database goes under a value named NUL, which is how Mono stores the name
vbNullChar that the programs read.

    python3 stubs/settings.py DATABASE "Data Source=127.0.0.1,14330" "User Id=sa" ...
"""
import os
import sys
from xml.sax.saxutils import escape

KEY = ('software', 'valvavik-kanzleisoftware', 'datenbanken')


def write(folders, values):
    path = os.path.join(os.path.expanduser('~'), '.mono', 'registry', 'CurrentUser', *folders)
    os.makedirs(path, exist_ok=True)
    entities = {'"': '&quot;'}
    lines = [f'<value name="{escape(name, entities)}"\ntype="string">{escape(data)}</value>'
             for name, data in values]
    with open(os.path.join(path, 'values.xml'), 'w', encoding='utf-8') as f:
        f.write('\n'.join(['<values>'] + lines + ['</values>']) + '\n')


def main(argv):
    if len(argv) < 2 or not all('=' in value for value in argv[2:]):
        sys.exit(__doc__)
    write(KEY, [('\0', argv[1])])
    write(KEY + (argv[1].lower(), 'verbindung'), [value.split('=', 1) for value in argv[2:]])


if __name__ == '__main__':
    main(sys.argv)
