/* Stand-in for the Windows DLL functions that the program imports (kernel32, user32): built by the
   build into libwin32native.so and mapped to those DLL names with Mono's <dllmap> in
   Win32Library.dll.config. */
#include <ctype.h>
#include <stdint.h>
#include <stdio.h>
#include <string.h>
#include <sys/statvfs.h>

static void copy_out(char *buffer, uint32_t size, const char *text)
{
	if (buffer == NULL || size == 0)
		return;
	strncpy(buffer, text, size - 1);
	buffer[size - 1] = '\0';
}

/* kernel32: a drive root such as "C:\" names this machine's root volume; the serial is that
   volume's file-system id folded to 32 bits. */
int64_t GetVolumeInformation(const char *rootPath, char *volumeName, uint32_t volumeNameSize,
	uint32_t *serialNumber, uint32_t *maxComponentLength, uint32_t *fileSystemFlags,
	char *fileSystemName, uint32_t fileSystemNameSize)
{
	struct statvfs info;
	const char *path = rootPath;
	if (path == NULL || (isalpha((unsigned char)path[0]) && path[1] == ':'))
		path = "/";
	if (statvfs(path, &info) != 0)
		return 0;
	uint64_t fsid = (uint64_t)info.f_fsid;
	if (serialNumber) *serialNumber = (uint32_t)(fsid ^ (fsid >> 32));
	if (maxComponentLength) *maxComponentLength = (uint32_t)info.f_namemax;
	if (fileSystemFlags) *fileSystemFlags = (uint32_t)info.f_flag;
	copy_out(volumeName, volumeNameSize, "");
	copy_out(fileSystemName, fileSystemNameSize, "");
	return 1;
}

static char *trim(char *text)
{
	char *end;
	while (isspace((unsigned char)*text))
		text++;
	end = text + strlen(text);
	while (end > text && isspace((unsigned char)end[-1]))
		*--end = '\0';
	return text;
}

/* kernel32: reads one key of one [section] of an INI file; the default when either is missing. */
uint32_t GetPrivateProfileString(const char *section, const char *key, const char *defaultValue,
	char *returned, uint32_t size, const char *fileName)
{
	char line[4096];
	int inSection = 0;
	FILE *file = fileName ? fopen(fileName, "r") : NULL;
	copy_out(returned, size, defaultValue ? defaultValue : "");
	if (file == NULL)
		return returned ? (uint32_t)strlen(returned) : 0;
	while (fgets(line, sizeof line, file))
	{
		char *text = trim(line);
		if (text[0] == '[')
		{
			char *close = strchr(text, ']');
			if (close) *close = '\0';
			inSection = strcasecmp(trim(text + 1), section) == 0;
		}
		else if (inSection)
		{
			char *equals = strchr(text, '=');
			if (equals == NULL)
				continue;
			*equals = '\0';
			if (strcasecmp(trim(text), key) == 0)
			{
				copy_out(returned, size, trim(equals + 1));
				break;
			}
		}
	}
	fclose(file);
	return returned ? (uint32_t)strlen(returned) : 0;
}

/* user32: the terminal bell. */
int32_t MessageBeep(uint32_t type)
{
	fputc('\a', stderr);
	fflush(stderr);
	return 1;
}

/* user32: the program's windows are drawn by Mono, not by a window manager this code reaches,
   so there is nothing to raise. */
int32_t SetForegroundWindow(void *window)
{
	return window != NULL;
}
