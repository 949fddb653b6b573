# Stand-in for JKCommentGetter and the Niconico Jikkyo server, which this machine cannot reach.
#   ruby JKCommentGetter.rb jkN yyyyMMddHHmmss yyyyMMddHHmmss [options] [-s N] [-e N]
# prints the chats of channel jkN whose date attribute (Unix seconds) lies between the two times,
# read as Japan time (-s and -e give the start and end as Unix seconds instead), one per CRLF-ended
# line inside <packet>. The chats come from the .xml and .txt comment logs in the folder jkN under
# stubs/jk, or under the folder that JKCOMMENTGETTER_LOGS names.
if ARGV.length < 3
  puts "Usage: ruby JKCommentGetter.rb jkN yyyyMMddHHmmss yyyyMMddHHmmss [-s N] [-e N]"
  exit 1
end
def jst(s)
  Time.new(s[0, 4].to_i, s[4, 2].to_i, s[6, 2].to_i, s[8, 2].to_i, s[10, 2].to_i, s[12, 2].to_i, "+09:00").to_i
end
channel = ARGV[0]
from = jst(ARGV[1])
to = jst(ARGV[2])
ARGV.each_cons(2) do |opt, value|
  from = value.to_i if opt == "-s"
  to = value.to_i if opt == "-e"
end
folder = File.join(ENV["JKCOMMENTGETTER_LOGS"] || File.join(__dir__, "jk"), channel)
chats = Dir.glob(File.join(folder, "*.{xml,txt}")).sort.flat_map do |log|
  File.read(log, encoding: "UTF-8").scan(%r{<chat\b[^>]*>.*?</chat>}m)
end
chats = chats.each_with_index.map { |chat, i| [chat[/\bdate="(\d+)"/, 1].to_i, i, chat] }
chats = chats.select { |date, _, _| date.between?(from, to) }.sort
$stdout.binmode
print "<?xml version=\"1.0\" encoding=\"UTF-8\"?>\r\n<packet>\r\n"
chats.each { |_, _, chat| print chat, "\r\n" }
print "</packet>\r\n"
