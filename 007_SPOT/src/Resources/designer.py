#!/usr/bin/env python3
"""Remakes Resources/Resource.Designer.cs from the resources with Debian's aapt, as Xamarin.Android's build does:
file-based names are lower-cased for aapt and mapped back to the file names' own spelling.
Needs the Debian packages aapt and android-framework-res. Run from 007_SPOT/src: python3 Resources/designer.py"""
import os, re, shutil, subprocess, tempfile

KINDS = {"anim": "Animation", "attr": "Attribute", "color": "Color", "dimen": "Dimension", "drawable": "Drawable",
         "id": "Id", "layout": "Layout", "string": "String", "style": "Style", "xml": "Xml", "array": "Array"}
FILE_KINDS = ("anim", "drawable", "layout", "xml")
src = os.path.dirname(os.path.abspath(__file__))
tmp = tempfile.mkdtemp()
spelling = {}
for folder in os.listdir(src):
    if not os.path.isdir(os.path.join(src, folder)):
        continue
    os.makedirs(os.path.join(tmp, "res", folder))
    for name in os.listdir(os.path.join(src, folder)):
        stem, ext = os.path.splitext(name)
        if folder in FILE_KINDS:
            spelling[(folder, stem.lower())] = stem
        target = os.path.join(tmp, "res", folder, (stem.lower() if folder in FILE_KINDS else stem) + ext)
        if ext == ".xml":
            with open(os.path.join(src, folder, name), encoding="utf-8") as f:
                text = re.sub(r"@(\+?)(%s)/([\w.]+)" % "|".join(FILE_KINDS), lambda m: "@" + m[1] + m[2] + "/" + m[3].lower(), f.read())
                text = re.sub(r'(type="(?:%s)" name=")([\w.]+)' % "|".join(FILE_KINDS), lambda m: m[1] + m[2].lower(), text)
            with open(target, "w", encoding="utf-8") as f:
                f.write(text)
        else:
            shutil.copyfile(os.path.join(src, folder, name), target)
os.makedirs(os.path.join(tmp, "gen"))
subprocess.run(["aapt", "package", "-f", "-m", "-J", os.path.join(tmp, "gen"), "-M", os.path.join(src, "..", "Properties", "AndroidManifest.xml"),
                "-S", os.path.join(tmp, "res"), "-I", "/usr/share/android-framework-res/framework-res.apk"], check=True)
rjava = open(next(os.path.join(d, f) for d, _, fs in os.walk(os.path.join(tmp, "gen")) for f in fs if f == "R.java")).read()
out = ["#pragma warning disable 1591", "// Made by Resources/designer.py from the resources (aapt's R.java); do not edit.", "",
       "namespace SPOT.Mobile.Client.Android", "{", "\t[global::System.CodeDom.Compiler.GeneratedCodeAttribute(\"aapt\", \"1\")]",
       "\tpublic partial class Resource", "\t{"]
for kind, body in re.findall(r"public static final class (\w+) \{(.*?)\n    \}", rjava, re.S):
    if kind not in KINDS:
        continue
    out += ["\t\tpublic partial class " + KINDS[kind], "\t\t{"]
    for name, value in re.findall(r"public static final int (\w+)=(0x[0-9a-f]+);", body):
        out.append("\t\t\tpublic const int %s = %s;" % (spelling.get((kind, name.lower()), name), value))
    out += ["\t\t}", ""]
out[-1:] = ["\t}", "}", "#pragma warning restore 1591", ""]
with open(os.path.join(src, "Resource.Designer.cs"), "w") as f:
    f.write("\n".join(out))
shutil.rmtree(tmp)
