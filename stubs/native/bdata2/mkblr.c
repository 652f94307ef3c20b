/* mkblr: the BData2.DLL stand-in's tool that writes a .blr result file from a plain text description. */

/* Built from these sources with -DBDATA2_MKBLR; examples/ holds sample descriptions.
 *
 * usage: mkblr description.txt result.blr
 *
 * The description is read line by line (UTF-8; '#' starts a comment line). Times are seconds.
 *   version <n>                          compatibility version of the file (default 12)
 *   desc <item> <text>                   result file description, item: filetype app appver instrument
 *                                        instrumentid ifc timestamp (OLE date number) filetags environment
 *                                        appexe; repeating an item adds a line
 *   env <key>=<value>                    a line of the environment description
 *   filetag <text>                       a line of the file tags description
 *   notebook <text>                      a line of the notebook
 *   appdata <name> <text>                a line of the application data stream <name>
 *   chip <item> <value>                  chip data, item: name displayname id lotno firstusedate ifc
 *                                        ifcdesc nofcs nospots lastmodtime lastusetime
 *   spot <fc> <spot> <item> <value>      spot data, item: ligand level immobdate comment immobfile
 *   cycle <n>                            the cycle the following events and runs belong to (default 1)
 *   event <time> <class> <parameters>    an event of the cycle (class 33 starts an injection,
 *                                        parameters such as i=Sample 1;...)
 *   run <window> <title>                 a run (a window of the cycle); then in the run:
 *   chart <title>                        its chart title
 *   axis x|x2|y|y2 <min> <max> <tick> <label>   its axis scale (-1: not set)
 *   curve <name>                         a curve of the run; then for the curve:
 *     label x|y <text>, unit x|y <text>  axis label and unit
 *     class <n>                          curve class (default 1, sensorgram)
 *     sampled                            a sampled curve (default: XY curve)
 *     keyword <key> = <value>            a keyword
 *     rpoint <time> <window> <baseline 0|1> <id>   a report point
 *     attr <color> <line style> <line size> <marker style> <marker size> <overlay>
 *     data                               followed by lines "<time> <response> [quality]" up to "end";
 *                                        a nonzero quality marks bad data
 *   use <curve name>                     shows a curve defined before in this run too
 */
#ifdef BDATA2_MKBLR
#include "bdata2.h"

int main(int argc, char **argv)
{
	FILE *f;
	long len;
	char *raw, *text, msg[160];
	rfile *rf;
	stgroot r;
	int e;
	if (argc != 3) { fprintf(stderr, "usage: mkblr description.txt result.blr\n"); return 2; }
	if (!(f = fopen(argv[1], "rb"))) { perror(argv[1]); return 1; }
	fseek(f, 0, SEEK_END);
	len = ftell(f);
	fseek(f, 0, SEEK_SET);
	raw = calloc(1, len + 1);
	if (!raw || (long)fread(raw, 1, len, f) != len) { fprintf(stderr, "%s: cannot read\n", argv[1]); return 1; }
	fclose(f);
	text = in_str(&raw);
	if (!(rf = rf_parse(text, msg, sizeof msg))) { fprintf(stderr, "%s: %s\n", argv[1], msg); return 1; }
	memset(&r, 0, sizeof r);
	r.top = node_add(NULL, "", 1);
	strcpy(r.info.compat, "Result File");
	r.info.compver = rf_version(rf);
	r.info.hascompat = 1;
	strcpy(r.info.app, "mkblr");
	rf_free(rf);
	if ((e = stm_put(r.top, "Result", text, (int)strlen(text))) || (e = stg_write(&r, argv[2]))) {
		fprintf(stderr, "%s: cannot write (BData error %d)\n", argv[2], e);
		return 1;
	}
	return 0;
}
#endif
