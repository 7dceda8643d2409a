/* Stand-in for MAPI32.dll, the mail client's Simple MAPI provider: the eight functions that 015's
   MapiLibrary imports, over a mail folder of .eml files. The folder is named by the environment
   variable MAPI_MAIL_FOLDER, else it is ~/Mail. Sent mail is written there as a new .eml file;
   messages are found, read and deleted there, and a message's id is its file name without
   ".eml". There is no address book and no window: the send dialog is not shown. Built by the
   Win32Library build with gcc into libmapi32.so and mapped to MAPI32.dll with Mono's <dllmap> in
   Win32Library.dll.config. */
#define _GNU_SOURCE
#include <errno.h>
#include <dirent.h>
#include <stddef.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <time.h>
#include <unistd.h>

/* Result codes, as MapiLibrary.GetMapiErrorMessage names them. */
enum { SUCCESS = 0, FAILURE = 2, LOGIN_FAILURE = 3, INSUFFICIENT_MEMORY = 5, ATTACHMENT_NOT_FOUND = 11,
	ATTACHMENT_WRITE_FAILURE = 13, NO_MESSAGES = 16, INVALID_MESSAGE = 17, INVALID_SESSION = 19,
	NOT_SUPPORTED = 26 };

/* ReadMessageFlags of SimpleMapiLibrary. */
#define ONLY_READ_HEADER_INFORMATION 0x40
#define SUPPRESS_ATTACHMENTS 0x800

/* The records as MapiLibrary lays them out (MAPIRecipientHelper, MAPIAttachmentHelper,
   MAPIMessageHelper). */
typedef struct { int32_t reserved, recipClass; char *name, *address; int32_t eIDSize; void *entryID; } Recipient;
typedef struct { int32_t reserved, flags, position; char *path, *name; void *type; } Attachment;
typedef struct
{
	int32_t reserved;
	char *subject, *noteText, *messageType, *dateReceived, *conversationID;
	int32_t flags;
	Recipient *originator;
	int32_t recipCount;
	Recipient *recips;
	int32_t fileCount;
	Attachment *files;
} Message;

/* A message that MAPIReadMail hands out, with every block it points to chained to it, so that
   MAPIFreeBuffer releases them together. */
typedef struct Block { struct Block *next; } Block;
typedef struct { Block *blocks; Message message; } Buffer;

static const char *months[] = { "Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec" };
static const char *days[] = { "Sun", "Mon", "Tue", "Wed", "Thu", "Fri", "Sat" };
static const char base64[] = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/";
static uintptr_t lastSession;
static char logonUser[256];
static unsigned sent;

static void *allocate(Buffer *buffer, size_t size)
{
	Block *block = calloc(1, sizeof(Block) + size);
	if (block == NULL)
		return NULL;
	block->next = buffer->blocks;
	buffer->blocks = block;
	return block + 1;
}

static char *copy(Buffer *buffer, const char *text, size_t length)
{
	char *result = allocate(buffer, length + 1);
	if (result)
		memcpy(result, text, length);
	return result;
}

/* The mail folder, made when it is missing; NULL when it can't be made. */
static const char *mail_folder(char *path, size_t size)
{
	const char *folder = getenv("MAPI_MAIL_FOLDER");
	char *slash;
	if (folder && *folder)
		snprintf(path, size, "%s", folder);
	else
		snprintf(path, size, "%s/Mail", getenv("HOME") ? getenv("HOME") : ".");
	for (slash = strchr(path + 1, '/'); ; slash = strchr(slash + 1, '/'))
	{
		if (slash)
			*slash = '\0';
		if (mkdir(path, 0700) != 0 && errno != EEXIST)
			return NULL;
		if (slash == NULL)
			return path;
		*slash = '/';
	}
}

/* The file of a message id; ids are file names, so one holding a slash is no message. */
static int message_path(const char *id, char *path, size_t size)
{
	char folder[4096];
	if (id == NULL || *id == '\0' || strchr(id, '/') || mail_folder(folder, sizeof folder) == NULL)
		return 0;
	snprintf(path, size, "%s/%s.eml", folder, id);
	return 1;
}

int32_t MAPILogon(void *window, const char *user, const char *password, int32_t flags, int32_t reserved, uintptr_t *session)
{
	char folder[4096];
	if (mail_folder(folder, sizeof folder) == NULL)
		return LOGIN_FAILURE;
	snprintf(logonUser, sizeof logonUser, "%s", user && *user ? user : getenv("USER") ? getenv("USER") : "");
	*session = ++lastSession;
	return SUCCESS;
}

int32_t MAPILogoff(uintptr_t session, void *window, int32_t flags, int32_t reserved)
{
	return session == 0 ? INVALID_SESSION : SUCCESS;
}

/* The address book dialog: there is no address book, and the import has no place for the
   recipients it would return. */
int32_t MAPIAddress(uintptr_t session, void *window, const char *caption, int32_t editFields, const char *labels,
	int32_t recipientCount, void *recipients, int32_t flags, int32_t reserved)
{
	return NOT_SUPPORTED;
}

static void write_base64(FILE *out, const unsigned char *data, size_t length)
{
	size_t i;
	for (i = 0; i < length; i += 3)
	{
		unsigned value = data[i] << 16 | (i + 1 < length ? data[i + 1] << 8 : 0) | (i + 2 < length ? data[i + 2] : 0);
		fputc(base64[value >> 18 & 63], out);
		fputc(base64[value >> 12 & 63], out);
		fputc(i + 1 < length ? base64[value >> 6 & 63] : '=', out);
		fputc(i + 2 < length ? base64[value & 63] : '=', out);
		if ((i / 3 + 1) % 19 == 0 || i + 3 >= length)
			fputc('\n', out);
	}
}

static size_t read_base64(const char *text, size_t length, unsigned char *out)
{
	size_t i, count = 0;
	unsigned value = 0, bits = 0;
	for (i = 0; i < length && text[i] != '='; i++)
	{
		const char *digit = text[i] ? strchr(base64, text[i]) : NULL;
		if (digit == NULL)
			continue;
		value = value << 6 | (unsigned)(digit - base64);
		bits += 6;
		if (bits >= 8)
		{
			bits -= 8;
			out[count++] = (unsigned char)(value >> bits);
		}
	}
	return count;
}

/* One header line: recipients of a class, joined with commas; nothing when there are none. */
static void write_recipients(FILE *out, const char *header, const Message *message, int recipClass)
{
	int i, written = 0;
	for (i = 0; i < message->recipCount; i++)
	{
		const Recipient *recipient = &message->recips[i];
		const char *address = recipient->address ? recipient->address : "";
		const char *name = recipient->name ? recipient->name : "";
		if (recipient->recipClass != recipClass || (*address == '\0' && *name == '\0'))
			continue;
		if (strncasecmp(address, "SMTP:", 5) == 0)
			address += 5;
		fprintf(out, written++ ? ",\n\t" : "%s: ", header);
		if (*address == '\0')
			fprintf(out, "%s", name);
		else if (*name == '\0' || strcmp(name, address) == 0)
			fprintf(out, "<%s>", address);
		else
			fprintf(out, "\"%s\" <%s>", name, address);
	}
	if (written)
		fputc('\n', out);
}

/* Writes the message into the mail folder as a new .eml file, named by the time it is sent so
   that the folder's order is the order of arrival. */
int32_t MAPISendMail(uintptr_t session, void *window, const Message *message, int32_t flags, int32_t reserved)
{
	char folder[4096], path[4200], id[64];
	time_t now = time(NULL);
	struct tm local;
	FILE *out = NULL;
	int i;
	if (message == NULL)
		return FAILURE;
	for (i = 0; i < message->fileCount; i++)
		if (message->files[i].path == NULL || access(message->files[i].path, R_OK) != 0)
			return ATTACHMENT_NOT_FOUND;
	if (mail_folder(folder, sizeof folder) == NULL)
		return FAILURE;
	localtime_r(&now, &local);
	while (out == NULL)
	{
		snprintf(id, sizeof id, "%04d%02d%02d%02d%02d%02d-%d-%u", local.tm_year + 1900, local.tm_mon + 1, local.tm_mday,
			local.tm_hour, local.tm_min, local.tm_sec, (int)getpid(), ++sent);
		snprintf(path, sizeof path, "%s/%s.eml", folder, id);
		out = fopen(path, "wx");
		if (out == NULL && errno != EEXIST)
			return FAILURE;
	}
	if (*logonUser == '\0')
		snprintf(logonUser, sizeof logonUser, "%s", getenv("USER") ? getenv("USER") : "");
	if (*logonUser)
		fprintf(out, "From: %s\n", logonUser);
	write_recipients(out, "To", message, 1);
	write_recipients(out, "Cc", message, 2);
	write_recipients(out, "Bcc", message, 3);
	fprintf(out, "Subject: %s\n", message->subject ? message->subject : "");
	fprintf(out, "Date: %s, %d %s %04d %02d:%02d:%02d\n", days[local.tm_wday], local.tm_mday, months[local.tm_mon],
		local.tm_year + 1900, local.tm_hour, local.tm_min, local.tm_sec);
	fprintf(out, "Message-ID: <%s@mapi32>\nMIME-Version: 1.0\n", id);
	if (message->fileCount > 0)
		fprintf(out, "Content-Type: multipart/mixed; boundary=\"mapi32-%s\"\n\n--mapi32-%s\n", id, id);
	fprintf(out, "Content-Type: text/plain; charset=\"utf-8\"\n\n%s\n", message->noteText ? message->noteText : "");
	for (i = 0; i < message->fileCount; i++)
	{
		const Attachment *file = &message->files[i];
		const char *name = file->name && *file->name ? file->name : strrchr(file->path, '/') ? strrchr(file->path, '/') + 1 : file->path;
		FILE *in = fopen(file->path, "rb");
		unsigned char *data = NULL;
		long length = -1;
		if (in && fseek(in, 0, SEEK_END) == 0 && (length = ftell(in)) >= 0 && fseek(in, 0, SEEK_SET) == 0)
			data = malloc(length + 1);
		if (data == NULL || fread(data, 1, length, in) != (size_t)length)
		{
			free(data);
			if (in)
				fclose(in);
			fclose(out);
			unlink(path);
			return ATTACHMENT_NOT_FOUND;
		}
		fclose(in);
		fprintf(out, "\n--mapi32-%s\nContent-Type: application/octet-stream; name=\"%s\"\n"
			"Content-Disposition: attachment; filename=\"%s\"\nContent-Transfer-Encoding: base64\n\n", id, name, name);
		write_base64(out, data, length);
		free(data);
	}
	if (message->fileCount > 0)
		fprintf(out, "\n--mapi32-%s--\n", id);
	if (fclose(out) != 0)
	{
		unlink(path);
		return FAILURE;
	}
	return SUCCESS;
}

static int compare_names(const void *left, const void *right)
{
	return strcmp(*(char *const *)left, *(char *const *)right);
}

/* The id of the message after the seed in the folder's order of names (the first message when
   there is no seed). */
int32_t MAPIFindNext(uintptr_t session, void *window, const char *messageType, const char *seedMessageId,
	int32_t flags, int32_t reserved, char *messageId)
{
	char folder[4096], **names = NULL;
	size_t count = 0, i;
	int32_t result = NO_MESSAGES;
	struct dirent *entry;
	DIR *directory = mail_folder(folder, sizeof folder) ? opendir(folder) : NULL;
	if (directory == NULL)
		return FAILURE;
	while ((entry = readdir(directory)) != NULL)
	{
		size_t length = strlen(entry->d_name);
		char **grown;
		if (length <= 4 || strcmp(entry->d_name + length - 4, ".eml") != 0)
			continue;
		grown = realloc(names, (count + 1) * sizeof *names);
		if (grown == NULL)
			break;
		names = grown;
		names[count++] = strndup(entry->d_name, length - 4);
	}
	closedir(directory);
	if (count > 0)
		qsort(names, count, sizeof *names, compare_names);
	for (i = 0; i < count; i++)
	{
		if (result == NO_MESSAGES && (seedMessageId == NULL || *seedMessageId == '\0' || strcmp(names[i], seedMessageId) > 0))
		{
			snprintf(messageId, 513, "%s", names[i]);
			result = SUCCESS;
		}
		free(names[i]);
	}
	free(names);
	return result;
}

/* The unfolded value of a header in a header block (lines end in '\n'); NULL when absent. */
static char *header_value(Buffer *buffer, const char *headers, const char *name)
{
	size_t nameLength = strlen(name), length = 0;
	const char *line;
	char *value, *end;
	for (line = headers; *line && *line != '\n'; line = strchr(line, '\n') + 1)
		if (strncasecmp(line, name, nameLength) == 0 && line[nameLength] == ':')
			break;
	if (*line == '\0' || *line == '\n')
		return NULL;
	line += nameLength + 1;
	end = (char *)line;
	do
		end = strchr(end, '\n') + 1;
	while (*end == ' ' || *end == '\t');
	value = allocate(buffer, end - line + 1);
	if (value == NULL)
		return NULL;
	for (; line < end; line++)
	{
		if (*line == '\n' || *line == '\t')
			value[length++] = ' ';
		else
			value[length++] = *line;
	}
	while (length > 0 && value[length - 1] == ' ')
		value[--length] = '\0';
	while (*value == ' ')
		value++;
	return value;
}

static char *trim(char *text)
{
	char *end = text + strlen(text);
	while (*text == ' ' || *text == '"')
		text++;
	while (end > text && (end[-1] == ' ' || end[-1] == '"'))
		*--end = '\0';
	return text;
}

/* Splits an address list ("Name" <address>, address, …) into recipients of a class. */
static int add_recipients(Buffer *buffer, Recipient **recipients, int count, char *list, int recipClass)
{
	char *item = list;
	int quoted = 0, angled = 0;
	if (list == NULL)
		return count;
	for (;; list++)
	{
		if (*list == '"')
			quoted = !quoted;
		else if (*list == '<' || *list == '>')
			angled = *list == '<';
		else if (*list != '\0' && (*list != ',' || quoted || angled))
			continue;
		if (*list == '\0' || *list == ',')
		{
			int last = *list == '\0';
			char *open = strchr(item, '<'), *name, *address;
			Recipient *grown;
			*list = '\0';
			if (open)
			{
				*open = '\0';
				if (strchr(open + 1, '>'))
					*strchr(open + 1, '>') = '\0';
				address = trim(open + 1);
				name = trim(item);
			}
			else
				name = address = trim(item);
			if (*address || *name)
			{
				grown = allocate(buffer, (count + 1) * sizeof(Recipient));
				if (grown == NULL)
					return count;
				memcpy(grown, *recipients, count * sizeof(Recipient));
				*recipients = grown;
				grown[count].recipClass = recipClass;
				grown[count].address = address;
				grown[count++].name = *name ? name : address;
			}
			if (last)
				return count;
			item = list + 1;
		}
	}
}

/* "Tue, 15 Dec 2026 04:53:53 +0000" (or with a comma after the year) as "2026/12/15 04:53", the
   form MapiLibrary's callers parse. */
static char *date_received(Buffer *buffer, const char *date)
{
	char month[4] = "", *result;
	int day, year, hour, minute, m, used = 0;
	const char *comma;
	if (date == NULL)
		return NULL;
	comma = strchr(date, ',');
	if (comma && comma < date + 4)
		date = comma + 1;
	if (sscanf(date, " %d %3s %d%n", &day, month, &year, &used) != 3)
		return NULL;
	date += used;
	date += strspn(date, ", ");
	if (sscanf(date, "%d:%d", &hour, &minute) != 2)
		return NULL;
	for (m = 0; m < 12 && strcasecmp(months[m], month) != 0; m++)
		;
	if (m == 12 || (result = allocate(buffer, 20)) == NULL)
		return NULL;
	snprintf(result, 20, "%04d/%02d/%02d %02d:%02d", year, m + 1, day, hour, minute);
	return result;
}

/* A parameter such as boundary="x" or name=x of a header value; NULL when absent. */
static char *parameter(Buffer *buffer, const char *value, const char *name)
{
	const char *start = value ? strcasestr(value, name) : NULL;
	size_t length;
	if (start == NULL || start[strlen(name)] != '=')
		return NULL;
	start += strlen(name) + 1;
	if (*start == '"')
		start++;
	length = strcspn(start, "\";");
	return copy(buffer, start, length);
}

/* Saves an attachment part into a folder of its own under the temporary folder. */
static int save_attachment(Buffer *buffer, Attachment *file, const char *partHeaders, char *content, size_t length)
{
	char folder[4096], *name = parameter(buffer, header_value(buffer, partHeaders, "Content-Disposition"), "filename");
	char *encoding = header_value(buffer, partHeaders, "Content-Transfer-Encoding");
	FILE *out;
	if (name == NULL)
		name = parameter(buffer, header_value(buffer, partHeaders, "Content-Type"), "name");
	if (name == NULL || *name == '\0' || strchr(name, '/'))
		name = "attachment";
	snprintf(folder, sizeof folder, "%s/mapi32-XXXXXX", getenv("TMPDIR") ? getenv("TMPDIR") : "/tmp");
	if (mkdtemp(folder) == NULL || (file->path = allocate(buffer, strlen(folder) + strlen(name) + 2)) == NULL)
		return ATTACHMENT_WRITE_FAILURE;
	sprintf(file->path, "%s/%s", folder, name);
	file->name = name;
	file->position = -1;
	if (encoding && strcasecmp(encoding, "base64") == 0)
		length = read_base64(content, length, (unsigned char *)content);
	out = fopen(file->path, "wb");
	if (out == NULL || fwrite(content, 1, length, out) != length || fclose(out) != 0)
		return ATTACHMENT_WRITE_FAILURE;
	return SUCCESS;
}

/* The body and the attachments of a multipart message: the first text part is the body, parts
   with a file name are attachments. */
static int read_parts(Buffer *buffer, Message *message, char *body, const char *boundary, int withAttachments)
{
	char delimiter[512];
	char *part;
	snprintf(delimiter, sizeof delimiter, "\n--%s", boundary);
	part = strstr(body - 1, delimiter);
	while (part)
	{
		char *headers = part + strlen(delimiter), *content, *next;
		if (strncmp(headers, "--", 2) == 0)
			break;
		headers = strchr(headers, '\n');
		if (headers == NULL)
			break;
		headers++;
		content = strstr(headers - 1, "\n\n");
		if (content == NULL)
			break;
		content += 2;
		next = strstr(content - 1, delimiter);
		if (next == NULL)
			next = content + strlen(content);
		if (next < content)
			content = next;
		if (parameter(buffer, header_value(buffer, headers, "Content-Disposition"), "filename") == NULL
			&& parameter(buffer, header_value(buffer, headers, "Content-Type"), "name") == NULL)
		{
			if (message->noteText == NULL)
				message->noteText = copy(buffer, content, next - content);
		}
		else if (withAttachments)
		{
			Attachment *grown = allocate(buffer, (message->fileCount + 1) * sizeof(Attachment));
			int result;
			if (grown == NULL)
				return INSUFFICIENT_MEMORY;
			memcpy(grown, message->files, message->fileCount * sizeof(Attachment));
			message->files = grown;
			result = save_attachment(buffer, &grown[message->fileCount++], headers, content, next - content);
			if (result != SUCCESS)
				return result;
		}
		part = *next ? next : NULL;
	}
	return SUCCESS;
}

int32_t MAPIFreeBuffer(void *memory)
{
	Buffer *buffer;
	if (memory == NULL)
		return SUCCESS;
	buffer = (Buffer *)((char *)memory - offsetof(Buffer, message));
	while (buffer->blocks)
	{
		Block *next = buffer->blocks->next;
		free(buffer->blocks);
		buffer->blocks = next;
	}
	free(buffer);
	return SUCCESS;
}

/* Reads a message of the mail folder; the header flag leaves out body and attachments. */
int32_t MAPIReadMail(uintptr_t session, void *window, const char *messageId, int32_t flags, int32_t reserved, Message **message)
{
	char path[4200], *text, *body, *from, *boundary;
	long length = -1;
	size_t i, kept = 0;
	Buffer *buffer;
	Message *read;
	FILE *in;
	int result = SUCCESS;
	if (!message_path(messageId, path, sizeof path) || (in = fopen(path, "rb")) == NULL)
		return INVALID_MESSAGE;
	buffer = calloc(1, sizeof(Buffer));
	if (buffer == NULL)
	{
		fclose(in);
		return INSUFFICIENT_MEMORY;
	}
	read = &buffer->message;
	if (fseek(in, 0, SEEK_END) != 0 || (length = ftell(in)) < 0 || fseek(in, 0, SEEK_SET) != 0
		|| (text = allocate(buffer, length + 2)) == NULL || fread(text, 1, length, in) != (size_t)length)
	{
		fclose(in);
		MAPIFreeBuffer(read);
		return FAILURE;
	}
	fclose(in);
	for (i = 0; i < (size_t)length; i++)
		if (text[i] != '\r')
			text[kept++] = text[i];
	text[kept] = '\n';
	/* Header values are read up to the blank line that ends the headers. */
	body = strstr(text, "\n\n");
	body = body ? body + 2 : text + kept + 1;
	read->subject = header_value(buffer, text, "Subject");
	read->dateReceived = date_received(buffer, header_value(buffer, text, "Date"));
	from = header_value(buffer, text, "From");
	if (from)
	{
		Recipient *originator = NULL;
		if (add_recipients(buffer, &originator, 0, from, 0) == 1)
			read->originator = originator;
	}
	read->recipCount = add_recipients(buffer, &read->recips, 0, header_value(buffer, text, "To"), 1);
	read->recipCount = add_recipients(buffer, &read->recips, read->recipCount, header_value(buffer, text, "Cc"), 2);
	read->recipCount = add_recipients(buffer, &read->recips, read->recipCount, header_value(buffer, text, "Bcc"), 3);
	if (!(flags & ONLY_READ_HEADER_INFORMATION))
	{
		boundary = parameter(buffer, header_value(buffer, text, "Content-Type"), "boundary");
		if (boundary)
			result = read_parts(buffer, read, body, boundary, !(flags & SUPPRESS_ATTACHMENTS));
		else
			read->noteText = body;
	}
	if (result != SUCCESS)
	{
		MAPIFreeBuffer(read);
		return result;
	}
	*message = read;
	return SUCCESS;
}

int32_t MAPIDeleteMail(uintptr_t session, void *window, const char *messageId, int32_t flags, int32_t reserved)
{
	char path[4200];
	if (!message_path(messageId, path, sizeof path) || unlink(path) != 0)
		return INVALID_MESSAGE;
	return SUCCESS;
}
