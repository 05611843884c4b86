#!/bin/sh
# Stands in for the vendor's rescue card, legal notice and picture files: writes the sample
# PDFs to pdf/ and the placeholder pictures to image/ beside this script (run it again after
# changing the lists below). The PDFs are one-page PDF 1.4 files written as text; the xref
# offsets are counted from the bytes written. Pictures need ImageMagick's convert.
set -e
cd "$(dirname "$0")"

# writepdf FILE LINE1 LINE2 LINE3: a one-page PDF showing three lines of ASCII text (no parentheses
# or backslashes in the text).
writepdf() {
	file=$1
	content="BT /F1 20 Tf 72 760 Td ($2) Tj 0 -30 Td ($3) Tj 0 -30 Td ($4) Tj ET"
	: > "$file"
	printf '%%PDF-1.4\n' >> "$file"
	o1=$(wc -c < "$file")
	printf '1 0 obj\n<< /Type /Catalog /Pages 2 0 R >>\nendobj\n' >> "$file"
	o2=$(wc -c < "$file")
	printf '2 0 obj\n<< /Type /Pages /Kids [3 0 R] /Count 1 >>\nendobj\n' >> "$file"
	o3=$(wc -c < "$file")
	printf '3 0 obj\n<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Contents 4 0 R /Resources << /Font << /F1 5 0 R >> >> >>\nendobj\n' >> "$file"
	o4=$(wc -c < "$file")
	printf '4 0 obj\n<< /Length %d >>\nstream\n%s\nendstream\nendobj\n' "$(printf '%s' "$content" | wc -c)" "$content" >> "$file"
	o5=$(wc -c < "$file")
	printf '5 0 obj\n<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>\nendobj\n' >> "$file"
	xref=$(wc -c < "$file")
	{
		printf 'xref\n0 6\n0000000000 65535 f \n'
		for o in $o1 $o2 $o3 $o4 $o5; do
			printf '%010d 00000 n \n' "$o"
		done
		printf 'trailer\n<< /Size 6 /Root 1 0 R >>\nstartxref\n%d\n%%%%EOF\n' "$xref"
	} >> "$file"
}

rm -rf pdf image docs
mkdir pdf image docs

# Rescue cards: language-fza-hst-lfnr.pdf
for id in 01-023-0045 01-023-0046 01-023-0050 01-023-0051 01-023-0052 01-023-0053 01-023-0054 01-015-0007 01-042-0012 01-042-0013; do
	writepdf "pdf/de-$id.pdf" "Rettungskarte $id" "Sprache: de" "Beispieldaten"
done
for id in 01-023-0045 01-023-0050; do
	writepdf "pdf/en-$id.pdf" "Rescue card $id" "Language: en" "Sample data"
done

# Legal notices of the makers: language-hst-0000.pdf
for hst in 023 015 042; do
	writepdf "pdf/de-$hst-0000.pdf" "Rechtliche Hinweise Hersteller $hst" "Sprache: de" "Beispieldaten"
	writepdf "pdf/en-$hst-0000.pdf" "Legal notice maker $hst" "Language: en" "Sample data"
done

# Documents of the program in the data folder: usage notes, disclaimer, privacy policy.
writepdf "docs/Nutzungshinweise_de.pdf" "Nutzungshinweise" "Sprache: de" "Beispieldaten"
writepdf "docs/Haftungsausschluss_de.pdf" "Haftungsausschluss" "Sprache: de" "Beispieldaten"
writepdf "docs/Datenschutzbestimmungen_de.pdf" "Datenschutzbestimmungen" "Sprache: de" "Beispieldaten"

# Vehicle pictures: fza-hst-lfnr-view.jpg, views as in table bildAnsicht.
for view in front side rear; do
	convert -size 300x180 xc:lightsteelblue -fill black -gravity center -pointsize 24 \
		-annotate 0 "01-023-0045 $view" -strip -quality 80 "image/01-023-0045-$view.jpg"
done
convert -size 300x180 xc:wheat -fill black -gravity center -pointsize 24 \
	-annotate 0 "01-023-0050 front" -strip -quality 80 "image/01-023-0050-front.jpg"
